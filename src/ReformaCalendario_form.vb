' Shows one company's calendars for a chosen year in two grids and lets the user open, copy,
' validate and check them. The top grid holds the company's base calendar and the bottom grid
' holds one row per work centre; both compute holiday counts and summed hour values in SQL from
' fechas and horas_convenio. Loading the year list on start selects a year, which sets anyo_sel
' and fills both grids, and closing any child dialog refills them. The alert check reads the
' hidden id cells and the validator cell of the centres grid, so that grid must be loaded first.
' _id_empresa and _auth_id must be set before the form loads, because the first grid load and
' every error report use them.
Imports System.ComponentModel
Imports System.Globalization
Imports MySqlConnector

Public Class ReformaCalendario_form

    Public _id_empresa As String
    ''' <summary>
    ''' Current user's id: passed to the error builder, the log and the child dialogs, and written
    ''' as cod_empleado_valida when a centre is validated.
    ''' </summary>
    Public _auth_id As String
    ''' <summary>
    ''' Year chosen in the combo, kept as text. It is set only in ano_sel_SelectedIndexChanged and
    ''' feeds every reload and the alert check.
    ''' </summary>
    Public anyo_sel As String
    ''' <summary>
    ''' Filled by cargarGridCalendarioBase with the first column of the base grid's first row, or ""
    ''' when that is null. It is used in the base dialog's title and as its _base_text.
    ''' </summary>
    Public empresa_text As String
    ''' <summary>
    ''' Its getError result is the text shown in every error box on this form.
    ''' </summary>
    Private err As New ControlErrores
    ''' <summary>
    ''' Used to centre the form over its parent and to write the validation log entry.
    ''' </summary>
    Private tool As New Tools

    Private Sub ReformaCalendario_form_Load(sender As Object, e As EventArgs) Handles Me.Load
        tool.CenterForm(Me, Me.ParentForm)
        ' The worker hands the filling of the year list to the UI thread, and the first selection
        ' is made in RunWorkerCompleted. That selection is what triggers the first grid load.
        BackgroundWorker2.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Binds the year combo to the distinct years found in fechas from 2010 up to next year, newest
    ''' first. Run in 2025 against a fechas table that covers those years, the list is 2026, 2025,
    ''' …, 2010.
    ''' </summary>
    Private Sub cargarComboAños()
        Dim bbdd As New BBDD
        Try
            Dim sql As String
            ' The adapter below is built from the connection string, so Fill opens and closes its
            ' own connection apart from this one.
            If (Not bbdd.isOpen) Then
                bbdd.abrirConexion()
            End If

            sql = "SELECT
	                DISTINCT YEAR(f.fecha) AS anos
                FROM fechas AS f
                WHERE YEAR(f.fecha) >= 2010 AND YEAR(f.fecha) <= YEAR(NOW()) + 1 ORDER BY anos DESC"

            Dim bd As String = bbdd.conectionString
            Dim consulta As MySqlDataAdapter = New MySqlDataAdapter(sql, bd)
            Dim dsGrid As New DataTable
            consulta.Fill(dsGrid)
            ' Setting DataSource raises SelectedIndexChanged, and until ValueMember is set,
            ' SelectedValue is a DataRowView. The handler is detached during binding so that no
            ' reload runs with that value; the real first selection comes later, in
            ' RunWorkerCompleted.
            RemoveHandler ano_sel.SelectedIndexChanged, AddressOf ano_sel_SelectedIndexChanged
            ano_sel.DataSource = dsGrid
            ano_sel.DisplayMember = "anos"
            ano_sel.ValueMember = "anos"
            AddHandler ano_sel.SelectedIndexChanged, AddressOf ano_sel_SelectedIndexChanged

            bbdd.cerrarConexion()

        Catch ex As MySqlException
            ' On failure the combo stays unbound and the error text is shown; no grid gets loaded.
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar combo años.", Nothing, Nothing, ex.ErrorCode), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar combo años.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the base-calendar grid for one year. The query returns a single row for the
    ''' company: the base calendar id (hidden), the company name, the count of holiday type 1 and
    ''' the summed hour values. Clearing the columns first matters, because each call inserts a new
    ''' image column; without the clear, reloads would pile up duplicate Editar columns.
    ''' </summary>
    Private Sub cargarGridCalendarioBase(anyo As String)
        grid_calendario_base.DataSource = Nothing
        grid_calendario_base.Refresh()
        grid_calendario_base.Columns.Clear()
        Dim bbdd As New BBDD
        Try
            If (Not bbdd.isOpen) Then
                bbdd.abrirConexion()
            End If

            ' Because of the LEFT JOINs, the company row appears even when it has no base calendar
            ' for the year; then the id is null. A count of zero is turned into NULL so that the
            ' cell shows empty. Subquery h walks every date of the year. A laborable day whose
            ' effective type is 1 takes the hour value of the 'Convencionales' row linked to its
            ' weekday and valid on that date. Any other day takes the 'Extras' row for its
            ' effective type, and a date with a company-wide holiday counts as type 3. Days with
            ' no match add 0.
            Dim buscar As String = "SELECT
                                        f.id_calendario_base AS id_calendario_base,
	                                    e.empresa AS Empresa,
	                                    IF(COUNT(fc.fecha) = 0, null, COUNT(fc.fecha)) AS `Días Festivos Nacionales`,
                                        h.hora_min AS `Total Horas Laborables`
                                    FROM empresas As e
                                    LEFT JOIN calendarios_base AS f On e.id_empresa = f.id_empresa And f.anyo = @anyo
                                    LEFT JOIN festivos_convenio AS fc ON fc.id_calendario_base = f.id_calendario_base AND fc.id_tipo_festivo = 1 AND YEAR(fc.fecha) = f.anyo
                                    LEFT JOIN (
                                        SELECT
	                                        GROUP_CONCAT(DISTINCT fc.id_calendario_base) AS id_calendario_base,
	                                        SUM(IFNULL(
	                                        IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min )
	                                        , 0)) 
	                                        AS hora_min 
                                        FROM fechas AS f 
                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                                        LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND fc.id_centro_trabajo IS NULL AND fc.id_calendario_base = (SELECT x.id_calendario_base FROM  calendarios_base AS x WHERE x.id_empresa = @id_empresa And x.anyo = @anyo)
                                        LEFT JOIN (
	                                        SELECT 
	                                        hc.id_hora_conv,
	                                        hc.f_ini,
	                                        hc.f_fin,
	                                        hd.id_dia_semana
                                        FROM horas_convenio AS hc
                                        LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                                        WHERE hc.id_centro_trabajo IS NULL AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                                        ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                                        LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                                        LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo IS NULL AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                         
                                        WHERE YEAR(f.fecha) = @anyo
                                    ) AS h ON h.id_calendario_base = f.id_calendario_base
                                    WHERE e.id_empresa = @id_empresa
                                    GROUP BY e.id_empresa"

            Dim bd As String = bbdd.conectionString
            Dim consulta As MySqlDataAdapter
            Dim conBuilder As MySqlCommandBuilder
            Dim bs As BindingSource = New BindingSource

            consulta = New MySqlDataAdapter(buscar, bd)
            ' The year is passed as text and compared with YEAR() and anyo on the server.
            consulta.SelectCommand.Parameters.AddWithValue("@anyo", anyo)
            consulta.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            conBuilder = New MySqlCommandBuilder(consulta)
            ' The adapter does not use this connection, so closing it here does not affect the
            ' Fill below.
            bbdd.cerrarConexion()

            Dim dsGrid As New DataTable
            dsGrid.Locale() = CultureInfo.InvariantCulture
            consulta.Fill(dsGrid)
            bs.DataSource = dsGrid
            grid_calendario_base.DataSource = dsGrid

            ' Column 0 is id_calendario_base: hidden, but read by the click handler to pass
            ' _id_base.
            grid_calendario_base.Columns(0).Visible() = False

            '#Boton editar Pestaña Centro
            Dim EditColumn As New DataGridViewImageColumn
            EditColumn.HeaderText = "Editar"
            EditColumn.Image = My.Resources.editarCal
            EditColumn.Name = "btne"
            ' Inserted at index 4, after the four query columns. The click handler accepts any
            ' image column in this grid, and this is the only one.
            Me.grid_calendario_base.Columns.Insert(4, EditColumn)

            ' This assumes the query returned a row. If _id_empresa matches no company, the table
            ' is empty, Rows(0) throws, and the generic catch shows the error with the grid left
            ' half built.
            If Not IsDBNull(dsGrid.Rows(0)(0)) Then
                empresa_text = dsGrid.Rows(0)(0)
            Else
                empresa_text = ""
            End If

            grid_calendario_base.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendario_base.ColumnHeadersDefaultCellStyle.Font = New Font(grid_calendario_base.Font.FontFamily, 7, System.Drawing.FontStyle.Bold)
            grid_calendario_base.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendario_base.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim dias As Integer = 0

            ' Cell 2 holds the type-1 holiday count, which the query returns as NULL for zero. So
            ' a base calendar with no national holidays leaves dias at 0 and the row turns salmon.
            If Not IsDBNull(grid_calendario_base.Rows(0).Cells(2).Value) Then
                dias = Integer.Parse(grid_calendario_base.Rows(0).Cells(2).Value)
            End If

            If dias = 0 Then
                grid_calendario_base.Rows(0).DefaultCellStyle.BackColor = Color.LightSalmon
            End If

        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar Calendario Base", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar Calendario Base", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the centres grid with one row per work centre in the company's delegations, sorted
    ''' by delegation. Columns by index: 0 centre id, 1 base calendar id, 2 delegation, 3 centre, 4
    ''' base company name, 5 type-2 holiday count, 6 type-3 holiday count, 7 hour total, 8 alerts, 9
    ''' validator. The button columns and the alert and validation code all rely on these fixed
    ''' positions.
    ''' </summary>
    Private Sub cargarGridCalendariosCentros(anyo As String)
        grid_calendarios_centros.DataSource = Nothing
        grid_calendarios_centros.Refresh()
        grid_calendarios_centros.Columns.Clear()
        Dim bbdd As New BBDD
        Try
            If (Not bbdd.isOpen) Then
                bbdd.abrirConexion()
            End If

            ' The base id and its company come from the centre's own holiday rows for that year,
            ' so a centre with none gets a null base id. Column 8 is only a '...' placeholder
            ' until the alert check runs. Column 9 reads only validations not yet undone
            ' (cod_empleado_desvalida IS NULL), and IFNULL turns a missing one into ''. The
            ' validate button and the row colouring test for exactly that ''.
            Dim buscar As String = "SELECT 
		                                    ct.id_centro_trabajo,
		                                    c.id_calendario_base,
		                                    d.delegacion As `Delegación`, 
		                                    ct.centro_trabajo As Centro,
		                                    e.empresa AS `Calendario Base`,
		                                    IF(SUM(IF(fc.id_tipo_festivo = 2, 1, 0)) = 0, NULL, SUM(IF(fc.id_tipo_festivo = 2, 1, 0)))  AS `Días Festivos Centro`,
		                                    IF(SUM(IF(fc.id_tipo_festivo = 3, 1, 0)) = 0, NULL, SUM(IF(fc.id_tipo_festivo = 3, 1, 0))) AS `Días Festivos Exceso Jornada`,
		                                    h.hora_min AS `Total horas laborables`,
                                            '...' AS `Nº Alertas`,
                                            IFNULL(emp.nombre_completo, '') AS `Validado Por`
                                        FROM centros_trabajo AS ct
                                        LEFT JOIN delegaciones AS d ON d.id_delegacion = ct.id_delegacion
                                        LEFT JOIN festivos_convenio As fc On fc.id_centro_trabajo = ct.id_centro_trabajo AND YEAR(fc.fecha) = @anyo
                                        LEFT JOIN calendarios_base AS c On c.id_calendario_base = fc.id_calendario_base 
                                        LEFT JOIN calendarios_validaciones AS v ON v.id_centro_trabajo = ct.id_centro_trabajo AND v.anyo = @anyo AND v.cod_empleado_desvalida IS NULL
                                        LEFT JOIN empleados AS emp On emp.cod_empleado = v.cod_empleado_valida
                                        LEFT JOIN empresas AS e On e.id_empresa = c.id_empresa
                                        LEFT JOIN (
			                                    SELECT
				                                    ct.id_centro_trabajo,
				                                    SUM(IFNULL(IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min ), 0)) AS hora_min 
		                                        FROM fechas AS f 
		                                        LEFT JOIN centros_trabajo AS ct ON 1=1
                                                LEFT JOIN empresas AS emp ON emp.cod_empresa=ct.cod_empresa
		                                        LEFT JOIN calendarios_base As cb On cb.id_empresa = emp.id_empresa AND cb.anyo = @anyo
		                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
		                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
		                                        LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL) AND cb.id_calendario_base = fc.id_calendario_base
		                                        LEFT JOIN (
			                                        SELECT 
			                                            hc.id_hora_conv,
			                                            hc.id_centro_trabajo,
			                                            hc.f_ini,
			                                            hc.f_fin,
			                                            hd.id_dia_semana
		                                            FROM horas_convenio AS hc
		                                            LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
		                                            WHERE hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
		                                            ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL) AND s.id_centro_trabajo = ct.id_centro_trabajo
		                                            LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
		                                            LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = ct.id_centro_trabajo AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                        
		                                            WHERE YEAR(f.fecha) = @anyo 
		                                            GROUP BY ct.id_centro_trabajo
                                        ) AS h ON h.id_centro_trabajo = ct.id_centro_trabajo
                                        WHERE d.id_empresa = @id_empresa 
                                        GROUP BY ct.id_centro_trabajo
                                        ORDER BY d.delegacion"

            Dim bd As String = bbdd.conectionString
            Dim consulta As MySqlDataAdapter
            Dim conBuilder As MySqlCommandBuilder
            Dim bs As BindingSource = New BindingSource

            consulta = New MySqlDataAdapter(buscar, bd)
            consulta.SelectCommand.Parameters.AddWithValue("@anyo", anyo)
            consulta.SelectCommand.Parameters.AddWithValue("@id_empresa", _id_empresa)
            conBuilder = New MySqlCommandBuilder(consulta)
            ' As in the base grid, the adapter opens its own connection from the string, so this
            ' close does not block the Fill.
            bbdd.cerrarConexion()

            Dim dsGrid As New DataTable
            dsGrid.Locale() = CultureInfo.InvariantCulture
            consulta.Fill(dsGrid)
            bs.DataSource = dsGrid
            grid_calendarios_centros.DataSource = dsGrid
            ' Both id columns stay in the row for the click handler and the alert check, but are
            ' hidden.
            grid_calendarios_centros.Columns(0).Visible() = False
            grid_calendarios_centros.Columns(1).Visible() = False

            '#Boton editar Pestaña Centro
            Dim EditColumn As New DataGridViewImageColumn
            EditColumn.HeaderText = "Editar"
            EditColumn.Image = My.Resources.editarCal
            EditColumn.Name = "btn"
            ' Indexes 10, 11 and 12 follow the ten query columns, and the click handler dispatches
            ' on these exact numbers. Adding or removing a query column shifts them.
            Me.grid_calendarios_centros.Columns.Insert(10, EditColumn)

            '#Boton copiar Pestaña Centro
            Dim CopyColumn As New DataGridViewImageColumn
            CopyColumn.HeaderText = "Copiar"
            CopyColumn.Image = My.Resources.copiar
            CopyColumn.Name = "btnc"
            Me.grid_calendarios_centros.Columns.Insert(11, CopyColumn)

            '#Boton validar Pestaña Centro
            Dim ValColumn As New DataGridViewImageColumn
            ValColumn.HeaderText = "Validar"
            ValColumn.Image = My.Resources.validar
            ValColumn.Name = "btnv"
            Me.grid_calendarios_centros.Columns.Insert(12, ValColumn)

            grid_calendarios_centros.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.ColumnHeadersDefaultCellStyle.Font = New Font(grid_calendarios_centros.Font.FontFamily, 7, System.Drawing.FontStyle.Bold)
            ' Columns 5 to 8 hold counts, hours and the alert result, and are centred.
            grid_calendarios_centros.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_calendarios_centros.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar Calendario Centros", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar Calendario Centros", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Counts alerts for every centre row and writes the result into cell 8. A row gets one alert
    ''' for a missing base id and one for each holiday type with no rows. It can get up to five for
    ''' missing kinds of hour rows and one if any date lacks an hour value. One BBDD connection is
    ''' opened on demand and shared by all queries, then closed after the loop. Each check has its
    ''' own Try, so a failing check adds nothing and the others still run.
    ''' </summary>
    Private Sub cargarAlertasCentro(anyo As String)
        Dim bbdd As New BBDD
        Dim contador As Integer = 0
        ProgressBar1.Visible = True
        ' The bar's maximum is the row count, and its value rises by one per row.
        ProgressBar1.Maximum = grid_calendarios_centros.Rows.Count

        For Each row As DataGridViewRow In grid_calendarios_centros.Rows
            Dim numAlertas As Integer = 0
            ' A null id becomes 0. A centre without a base calendar still runs every check, and
            ' the holiday checks then look for rows with base id 0.
            Dim id_calendario_base As Integer = IIf(IsDBNull(row.Cells(1).Value), 0, row.Cells(1).Value)
            Dim id_centro_trabajo As Integer = IIf(IsDBNull(row.Cells(0).Value), 0, row.Cells(0).Value)

            If id_calendario_base = 0 Then
                numAlertas += 1
            End If

            '# 1. COMPROBAR SI EL CENTRO TIENE DIAS FESTIVOS ACORDE A LA DEFINICIÓN DE CALENDARIO.
            Try
                If (Not bbdd.isOpen) Then
                    bbdd.abrirConexion()
                End If

                ' The ids and the year are written straight into the SQL text. COUNT always
                ' returns exactly one row, so the loop runs once, and a total of 0 adds one alert.
                Dim buscar As String = "SELECT
                                                        " & id_centro_trabajo & " AS id_centro_trabajo,
		                                                IFNULL(COUNT(fc.fecha), 0) AS total
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & id_calendario_base & " AND fc.id_centro_trabajo = " & id_centro_trabajo & " AND YEAR(fc.fecha) = " & anyo & " AND fc.id_tipo_festivo = 2;"

                Dim Consulta As MySqlDataReader = bbdd.consulta(buscar)

                While Consulta.Read()
                    If Consulta("total") = 0 Then
                        numAlertas += 1
                    End If
                End While

                Consulta.Close()

            Catch ex As MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene días festivos.", Nothing, Nothing, ex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene días festivos.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            End Try

            '# 2. COMPROBAR SI EL CENTRO TIENE DIAS EXCESO DE JORNADA ACORDE A LA DEFINICIÓN DE CALENDARIO.
            Try
                If (Not bbdd.isOpen) Then
                    bbdd.abrirConexion()
                End If

                ' The same check as above, for holiday type 3 instead of 2.
                Dim buscar As String = "SELECT
                                                        " & id_centro_trabajo & " AS id_centro_trabajo,
		                                                IFNULL(COUNT(fc.fecha), 0) AS total
                                                    FROM festivos_convenio As fc 
                                                    WHERE fc.id_calendario_base = " & id_calendario_base & " AND fc.id_centro_trabajo = " & id_centro_trabajo & " AND YEAR(fc.fecha) = " & anyo & " AND fc.id_tipo_festivo = 3;"

                Dim Consulta As MySqlDataReader = bbdd.consulta(buscar)

                While Consulta.Read()
                    If Consulta("total") = 0 Then
                        numAlertas += 1
                    End If
                End While

                Consulta.Close()

            Catch ex As MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene días exceso jornada.", Nothing, Nothing, ex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene días exceso jornada.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            End Try

            '# 3. COMPROBAR SI EL CENTRO TIENE TODOS LOS TIPOS DE HORAS DEFINIDOS 
            Try
                If (Not bbdd.isOpen) Then
                    bbdd.abrirConexion()
                End If

                ' Each flag is 1 when its join found no hours row for this centre. falta_normal is
                ' a Convencionales row of type 1. falta_normal_extra is an Extras row of type 1.
                ' falta_dias is a Convencionales row linked to a weekday. falta_extra is an Extras
                ' row of type 2. falta_festivo is an Extras row of type 3. GROUP BY the constant
                ' id collapses the whole year into at most one row, so the loop adds between 0 and
                ' 5 alerts. If fechas has no dates for the year, no row comes back and nothing is
                ' added.
                Dim buscar As String = "SELECT
	                                                        " & id_centro_trabajo & " AS id_centro_trabajo,
	                                                        IF(hcsc.id_hora_conv IS NULL, 1, 0) As falta_normal,                                                      
	                                                        IF(hcse.id_hora_conv IS NULL, 1, 0) As falta_normal_extra,                                                      
	                                                        IF(s.id_hora_conv IS NULL, 1, 0) As falta_dias,                                                      
	                                                        IF(he.id_hora_conv IS NULL, 1, 0) As falta_extra,                                                      
	                                                        IF(hf.id_hora_conv IS NULL, 1, 0) As falta_festivo   
                                                        FROM fechas AS f 
                                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                                                        LEFT JOIN (
	                                                        SELECT 
	                                                        hc.id_hora_conv,
	                                                        hc.f_ini,
	                                                        hc.f_fin,
	                                                        hd.id_dia_semana
                                                        FROM horas_convenio AS hc
                                                        LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                                                        WHERE hc.id_centro_trabajo = " & id_centro_trabajo & " AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                                                        ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                                                        LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                                                        LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = " & id_centro_trabajo & " AND he.id_tipo_dia = 2 AND he.tipo_agrupacion = 'Extras'                         
                                                        LEFT JOIN horas_convenio AS hf ON hf.f_ini <= f.fecha AND (hf.f_fin >= f.fecha Or hf.f_fin IS NULL) AND hf.id_centro_trabajo = " & id_centro_trabajo & " AND hf.id_tipo_dia = 3 AND hf.tipo_agrupacion = 'Extras'                         
                                                        LEFT JOIN horas_convenio AS hcse ON hcse.f_ini <= f.fecha AND (hcse.f_fin >= f.fecha Or hcse.f_fin IS NULL) AND hcse.id_centro_trabajo = " & id_centro_trabajo & " AND hcse.id_tipo_dia = 1 AND hcse.tipo_agrupacion = 'Extras'                         
                                                        LEFT JOIN horas_convenio AS hcsc ON hcsc.f_ini <= f.fecha AND (hcsc.f_fin >= f.fecha Or hcsc.f_fin IS NULL) AND hcsc.id_centro_trabajo = " & id_centro_trabajo & " AND hcsc.id_tipo_dia = 1 AND hcsc.tipo_agrupacion = 'Convencionales'                         
                                                        WHERE YEAR(f.fecha) = " & anyo & " GROUP BY id_centro_trabajo"

                Dim Consulta As MySqlDataReader = bbdd.consulta(buscar)

                While Consulta.Read()
                    If Consulta("falta_normal") = 1 Then
                        numAlertas += 1
                    End If

                    If Consulta("falta_normal_extra") = 1 Then
                        numAlertas += 1
                    End If

                    If Consulta("falta_dias") = 1 Then
                        numAlertas += 1
                    End If

                    If Consulta("falta_extra") = 1 Then
                        numAlertas += 1
                    End If

                    If Consulta("falta_festivo") = 1 Then
                        numAlertas += 1
                    End If
                End While

                Consulta.Close()

            Catch ex As MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene todos los tipos de horas y días definidos.", Nothing, Nothing, ex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene todos los tipos de horas y días definidos.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            End Try

            '# 4. COMPROBAR SI EL CENTRO TIENE TODOS LOS DIAS CON HORARIO ACORDE A LA DEFINICIÓN DE CALENDARIO.
            Try
                Dim arrayDiasSinHorario As New ArrayList
                If (Not bbdd.isOpen) Then
                    bbdd.abrirConexion()
                End If

                ' Lists the year's dates whose hour value, by the same day rule as the grids,
                ' comes out NULL; HAVING keeps only those. Here the holiday join matches
                ' centre-specific or company-wide rows without filtering by base calendar.
                Dim buscar As String = "SELECT
	                                                        f.fecha,
	                                                        IF(t.is_laborable = 1 AND IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) = 1, hc.hora_min, he.hora_min ) AS hora_min 
                                                        FROM fechas AS f 
                                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                                        LEFT JOIN tipos_dia AS t ON t.id_tipo_dia = d.id_tipo_dia
                                                        LEFT JOIN festivos_convenio As fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = " & id_centro_trabajo & " OR fc.id_centro_trabajo IS NULL)
                                                        LEFT JOIN (
	                                                        SELECT 
	                                                        hc.id_hora_conv,
	                                                        hc.f_ini,
	                                                        hc.f_fin,
	                                                        hd.id_dia_semana
                                                        FROM horas_convenio AS hc
                                                        LEFT JOIN horas_convenio_dias AS hd ON hd.id_hora_conv = hc.id_hora_conv 
                                                        WHERE hc.id_centro_trabajo = " & id_centro_trabajo & " AND hc.id_tipo_dia = 1 AND hc.tipo_agrupacion = 'Convencionales'
                                                        ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.f_ini <= f.fecha AND (s.f_fin >= f.fecha Or s.f_fin IS NULL)
                                                        LEFT JOIN horas_convenio AS hc ON hc.id_hora_conv = s.id_hora_conv 
                                                        LEFT JOIN horas_convenio AS he ON he.f_ini <= f.fecha AND (he.f_fin >= f.fecha Or he.f_fin IS NULL) AND he.id_centro_trabajo = " & id_centro_trabajo & " AND he.id_tipo_dia = IF(fc.id_festivo IS NOT NULL, 3, t.id_tipo_dia) AND he.tipo_agrupacion = 'Extras'                         
                                                        WHERE YEAR(f.fecha) = " & anyo & "  
                                                        HAVING hora_min IS NULL
                                                        ORDER BY f.fecha ASC"

                Dim Consulta As MySqlDataReader = bbdd.consulta(buscar)

                While Consulta.Read()
                    arrayDiasSinHorario.Add(Consulta("fecha") & "")
                End While

                Consulta.Close()

                ' Only the count of dates matters: three dates without a schedule still add a
                ' single alert.
                If arrayDiasSinHorario.Count > 0 Then
                    numAlertas += 1
                End If

            Catch ex As MySqlException
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene todos los días con horario.", Nothing, Nothing, ex.ErrorCode), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Comprobar si el centro tiene todos los días con horario.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            End Try

            ' Cell 8 shows the alert count when it is above zero. Otherwise it shows "Sin validar"
            ' when cell 9 is empty and "OK" when a validator is set. For example, a centre with no
            ' base calendar, no holidays and no hours rows gets 1 + 2 + 5 + 1 = 9 alerts.
            row.Cells(8).Value = IIf(numAlertas = 0, IIf(row.Cells(9).Value = "", "Sin validar", "OK"), numAlertas.ToString)
            ' Salmon means at least one alert. Yellow means no alerts and no active validation,
            ' and green means no alerts and validated. The checks rely on cell 9 being '' rather
            ' than NULL.
            If numAlertas > 0 Then
                row.DefaultCellStyle.BackColor = Color.LightSalmon
            ElseIf row.Cells(9).Value = "" Then
                row.DefaultCellStyle.BackColor = Color.LightGoldenrodYellow
            ElseIf row.Cells(9).Value <> "" Then
                row.DefaultCellStyle.BackColor = Color.LightGreen
            End If

            contador += 1
            ProgressBar1.Value = contador
        Next

        ' The connection stays open across all rows and is closed only once the loop ends.
        bbdd.cerrarConexion()
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Any image column on a data row opens the base calendar dialog. A header click has RowIndex
    ''' -1 and is ignored. The dialog gets _centro_sel_id "-1" and _is_base 1, and its base id is -1
    ''' when no base calendar exists for the year.
    ''' </summary>
    Private Sub grid_calendario_base_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_calendario_base.CellContentClick

        Dim dgv = DirectCast(sender, DataGridView)

        If TypeOf (dgv.Columns(e.ColumnIndex)) Is DataGridViewImageColumn AndAlso e.RowIndex >= 0 Then

            Dim detalleCalendario As New ReformaCalendarioDetalles
            detalleCalendario._auth_id = _auth_id
            detalleCalendario._id_empresa = _id_empresa
            detalleCalendario._centro_sel_title = "Calendario Base " & empresa_text
            detalleCalendario._centro_sel_id = "-1"
            detalleCalendario._anyo_sel = ano_sel.SelectedValue
            detalleCalendario._id_base = IIf(IsDBNull(grid_calendario_base.Rows(e.RowIndex).Cells(0).Value), -1, grid_calendario_base.Rows(e.RowIndex).Cells(0).Value)
            detalleCalendario._is_base = 1
            detalleCalendario._base_text = empresa_text

            ' FormClosed fires before ShowDialog returns, so both grids are rebuilt from the
            ' database as soon as the dialog closes. Any earlier alert results are lost.
            AddHandler detalleCalendario.FormClosed, AddressOf ChildFormClosed
            detalleCalendario.ShowDialog()
        End If
    End Sub

    Private Sub grid_calendarios_centros_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_calendarios_centros.CellContentClick
        Dim dgv = DirectCast(sender, DataGridView)

        If TypeOf (dgv.Columns(e.ColumnIndex)) Is DataGridViewImageColumn AndAlso e.RowIndex >= 0 Then

            ' Column 10 (Editar) opens the same detail dialog for a centre, with _is_base 0.
            ' Unlike the base grid, a missing base id is sent as 0 here, and a missing base name
            ' as 0 as well.
            If e.ColumnIndex = 10 Then
                Dim detalleCalendario As New ReformaCalendarioDetalles
                detalleCalendario._auth_id = _auth_id
                detalleCalendario._id_empresa = _id_empresa
                detalleCalendario._centro_sel_title = "Calendario " & grid_calendarios_centros.Rows(e.RowIndex).Cells(3).Value
                detalleCalendario._centro_sel_id = grid_calendarios_centros.Rows(e.RowIndex).Cells(0).Value
                detalleCalendario._anyo_sel = ano_sel.SelectedValue
                detalleCalendario._id_base = IIf(IsDBNull(grid_calendarios_centros.Rows(e.RowIndex).Cells(1).Value), 0, grid_calendarios_centros.Rows(e.RowIndex).Cells(1).Value)
                detalleCalendario._is_base = 0
                detalleCalendario._base_text = IIf(IsDBNull(grid_calendarios_centros.Rows(e.RowIndex).Cells(4).Value), 0, grid_calendarios_centros.Rows(e.RowIndex).Cells(4).Value)

                AddHandler detalleCalendario.FormClosed, AddressOf ChildFormClosed
                detalleCalendario.ShowDialog()
            ElseIf e.ColumnIndex = 11 Then
                Dim detalleCalendario As New ventanaCopiarcalendario
                detalleCalendario._auth_id = _auth_id
                detalleCalendario._id_empresa = _id_empresa
                detalleCalendario._centro_sel_title = "Calendario " & grid_calendarios_centros.Rows(e.RowIndex).Cells(3).Value
                detalleCalendario._id_centro_trabajo = grid_calendarios_centros.Rows(e.RowIndex).Cells(0).Value
                detalleCalendario._anyo_sel = ano_sel.SelectedValue

                AddHandler detalleCalendario.FormClosed, AddressOf ChildFormClosedCopiaCal
                detalleCalendario.ShowDialog()
            ElseIf e.ColumnIndex = 12 Then
                Dim bbdd As New BBDD
                Dim buscar As String = ""

                If grid_calendarios_centros.Rows(e.RowIndex).Cells(9).Value = "" Then
                    'si la validación de ese año esta vacia, creamos la validación
                    Try
                        If (Not bbdd.isOpen) Then
                            bbdd.abrirConexion()
                        End If

                        buscar = "INSERT INTO calendarios_validaciones (id_centro_trabajo, anyo, cod_empleado_valida, fh_validacion) VALUES(" & grid_calendarios_centros.Rows(e.RowIndex).Cells(0).Value & ", " & ano_sel.SelectedValue & ", " & _auth_id & ", NOW())"

                        bbdd.manipuladorDatos(buscar)
                        tool.log(_auth_id, "", "Info", _auth_id & " valida el calendario del centro " & grid_calendarios_centros.Rows(e.RowIndex).Cells(3).Value, "Modificación Calendario", True)
                        bbdd.cerrarConexion()
                    Catch ex As MySqlException
                        MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Validar calendario.", Nothing, Nothing, ex.ErrorCode), MsgBoxStyle.Critical)
                    Catch ex As Exception
                        MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Validar calendario.", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                    End Try
                    ' The reload runs even when the insert failed, so cell 9 always shows what the
                    ' database now holds.
                    cargarGridCalendariosCentros(anyo_sel)
                Else
                    MsgBox("Ya está validado")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a copy, only the centres grid can have changed, so the base grid is left alone.
    ''' </summary>
    Private Sub ChildFormClosedCopiaCal(sender As Object, e As EventArgs)
        cargarGridCalendariosCentros(anyo_sel)
    End Sub

    ''' <summary>
    ''' The detail dialog can change either calendar, so both grids are rebuilt.
    ''' </summary>
    Private Sub ChildFormClosed(sender As Object, e As EventArgs)
        cargarGridCalendarioBase(anyo_sel)
        cargarGridCalendariosCentros(anyo_sel)
    End Sub

    ''' <summary>
    ''' This handler gets attached only once the combo is bound, so SelectedValue is a year here.
    ''' Both grids are rebuilt for it, and column 8 goes back to '...' until the alert check runs
    ''' again.
    ''' </summary>
    Private Sub ano_sel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ano_sel.SelectedIndexChanged
        anyo_sel = ano_sel.SelectedValue
        cargarGridCalendarioBase(anyo_sel)
        cargarGridCalendariosCentros(anyo_sel)
    End Sub

    ''' <summary>
    ''' Stops cell value errors in the centres grid from being thrown while the user works with it.
    ''' </summary>
    Private Sub grid_calendarios_centros_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grid_calendarios_centros.DataError
        e.ThrowException = False
    End Sub

    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        ' The combo belongs to the UI thread, so it is filled there.
        EndInvoke(BeginInvoke(New MethodInvoker(AddressOf cargarComboAños)))
    End Sub

    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        ' Index 1 is the second entry of the descending list. In 2025, with dates through 2026,
        ' that is 2025. Changing the index from the 0 set by binding raises SelectedIndexChanged
        ' and loads both grids. If the list has fewer than two years, this assignment throws.
        ano_sel.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Runs the alert check for the selected year on the rows already in the centres grid.
    ''' </summary>
    Private Sub comprobarAlertas_Click(sender As Object, e As EventArgs) Handles comprobarAlertas.Click
        cargarAlertasCentro(anyo_sel)
    End Sub
End Class
