Imports System.ComponentModel
Imports System.Threading
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True as soon as any employee on any date has more than one hour of types 5 and 6
    ''' combined, on a day that the query counts as festive for that employee's work centre. Each
    ''' key in lista_empleados is looked up in empleados_ids for its cod_empleado, so every key must
    ''' exist there. The search stops at the first such match.
    ''' </summary>
    Private Function comprobarSiTengoHorasFestivas(lista_empleados As List(Of String), lista_fechas As List(Of String), id_subasunto As String) As Boolean

        Dim is_max As Integer = 0
        Dim res As Boolean = False
        Dim bbdd As New BBDD
        If Not bbdd.isOpen() Then bbdd.abrirConexion()
        For Each fecha_ As String In lista_fechas
            For Each empleado_ As String In lista_empleados
                ' SUM has no GROUP BY, so the query always returns exactly one row. When nothing
                ' matches, that row carries a NULL id_hist_picaje. The INNER JOIN on
                ' desglose_picaje means only hours of types 5 and 6 count, and 1.5 such hours on a
                ' type 2 day gives is_max 1.
                Dim consultafestivo As String = "SELECT hp.id_hist_picaje, if(td.id_tipo_dia = 2 OR fes.id_festivo IS NOT NULL, If(IFNULL(SUM(dp.horas),0) > 1, 1, 0), 0) AS is_max FROM fechas As f " &
                "INNER JOIN dias_semana As d ON d.id_dia_semana = f.id_dia_semana " &
                "INNER JOIN tipos_dia AS td ON td.id_tipo_dia = d.id_tipo_dia " &
                "INNER JOIN historico_contratos AS hc ON hc.cod_empleado= " & empleados_ids(empleado_)("cod_empleado") & " AND (hc.f_alta <= '" & fecha_ & "' AND (hc.f_baja IS NULL OR '" & fecha_ & "' <= hc.f_baja)) " &
                "LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL) " &
                "LEFT JOIN festivos_convenio AS fes On fes.fecha = f.fecha AND (fes.id_centro_trabajo IS NULL OR fes.id_centro_trabajo = cct.id_centro_trabajo) " &
                "INNER JOIN historico_picajes AS hp ON (hp.id_historico_contrato = hc.id_historico_contrato OR hp.id_empleado = " & empleados_ids(empleado_)("cod_empleado") & ") AND hp.f_picaje = '" & fecha_ & "' AND hp.id_subasunto = " & id_subasunto & " " &
                "INNER JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje AND dp.id_tipo_hora IN (5, 6) " &
                "WHERE f.fecha = '" & fecha_ & "'"
                Dim result As MySqlDataReader = bbdd.consulta(consultafestivo)
                While result.Read
                    ' Appending an empty string turns a NULL column into "", so the single
                    ' all-NULL row that SUM produces on no match is skipped.
                    If result("id_hist_picaje") & "" <> "" Then

                        ' The reader is closed here because Exit For leaves the employee loop
                        ' before the Close below runs. The date loop goes on, but is_max is never
                        ' reset, so the result stays True.
                        If result.Item("is_max") = "1" Then
                            is_max = -1
                            result.Close()
                            Exit For
                        End If
                    End If
                End While
                result.Close()
            Next
        Next
        bbdd.cerrarConexion()
        ' is_max only ever holds 0 or -1, so any match returns True.
        Return (is_max <> 0)
    End Function

    ''' <summary>
    ''' Returns 0 when the new hours fit the limits, 1 when they push an employee over the agreed
    ''' daily maximum, and 2 when they stay under the minimum. A 1 always wins over a 2 across all
    ''' dates and employees. h_normales is the amount of new hours being added, passed as text.
    ''' </summary>
    Private Function comprobarHorasNormalesMax(lista_empleados As List(Of String), lista_fechas As List(Of String), h_normales As String) As Integer

        Dim is_max As Integer = 0
        Dim bbdd As New BBDD
        Dim res As MySqlDataReader
        If Not bbdd.isOpen() Then bbdd.abrirConexion()
        For Each fecha_ As String In lista_fechas
            For Each empleado_ As String In lista_empleados
                ' With an empty employee table no query runs, and the result stays 0.
                If empleados_ids.Count > 0 Then
                    ' Existing hours of grouping 1 (or with no type) are summed per active
                    ' contract and h_normales is added. The total is compared with the centre's
                    ' 'Convencionales' limit for that weekday, falling back to the limit with no
                    ' centre, scaled by porcentaje_jornada. For example, a max of 8 at 50% gives
                    ' 4, and 3 existing hours plus "2" new ones is 5, so is_max is 1. The comma is
                    ' swapped for a dot so "7,5" reaches SQL as 7.5.
                    Dim consulta_historico_contrato As String = "SELECT
		                                            IF(IFNULL(s.hora_max, s_def.hora_max) IS NULL, 0, If(IFNULL(SUM(dp.horas),0) +   " & h_normales.Replace(",", ".") & "   > (IFNULL(s.hora_max, s_def.hora_max) * (IFNULL(hc.porcentaje_jornada, 100) / 100)), 1, 0)) As is_max, 
		                                            IF(IFNULL(s.hora_min, s_def.hora_min) IS NULL, 0, If(IFNULL(SUM(dp.horas),0) +   " & h_normales.Replace(",", ".") & "  < (IFNULL(s.hora_min, s_def.hora_min) * (IFNULL(hc.porcentaje_jornada, 100) / 100)), 1, 0)) As is_min 
                                            FROM historico_contratos AS hc
                                            LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= '" & fecha_ & "' AND ('" & fecha_ & "' <= cct.f_fin OR cct.f_fin IS NULL) 
                                            INNER JOIN fechas AS f ON f.fecha = '" & fecha_ & "'
                                            INNER JOIN dias_semana AS d On d.id_dia_semana = f.id_dia_semana
                                            LEFT JOIN (
	                                            SELECT
		                                            hco_def.id_centro_trabajo,
		                                            hco_def_d.id_dia_semana,
		                                            hco_def.hora_min,
		                                            hco_def.hora_max
	                                            FROM horas_convenio AS hco_def
	                                            INNER JOIN horas_convenio_dias AS hco_def_d ON hco_def_d.id_hora_conv = hco_def.id_hora_conv
	                                            WHERE hco_def.tipo_agrupacion = 'Convencionales' AND (hco_def.f_ini <= '" & fecha_ & "' AND (hco_def.f_fin >= '" & fecha_ & "' OR hco_def.f_fin IS NULL))
                                            ) AS s_def ON s_def.id_dia_semana = d.id_dia_semana AND s_def.id_centro_trabajo IS NULL
                                            LEFT JOIN (
	                                            SELECT
		                                            hco.id_centro_trabajo,
		                                            hco_d.id_dia_semana,
		                                            hco.hora_min,
		                                            hco.hora_max
	                                            FROM horas_convenio AS hco
	                                            INNER JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
	                                            WHERE hco.tipo_agrupacion = 'Convencionales' AND (hco.f_ini <= '" & fecha_ & "' AND (hco.f_fin >= '" & fecha_ & "' OR hco.f_fin IS NULL))
                                            ) AS s ON s.id_dia_semana = d.id_dia_semana AND s.id_centro_trabajo = cct.id_centro_trabajo
                                            LEFT JOIN historico_picajes AS hp ON hp.id_historico_contrato = hc.id_historico_contrato AND hp.f_picaje = '" & fecha_ & "' 
                                            LEFT JOIN desglose_picaje AS dp On dp.id_historico_picaje = hp.id_hist_picaje 
                                            LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = dp.id_tipo_hora
                                            WHERE hc.cod_empleado =  " & empleados_ids(empleado_)("cod_empleado") & "  AND ('" & fecha_ & "' >= hc.f_alta AND ('" & fecha_ & "' <= hc.f_baja OR hc.f_baja IS NULL)) AND (th.id_agrupacion_tipo_hora IS NULL OR th.id_agrupacion_tipo_hora = 1)
                                            GROUP BY hc.id_historico_contrato"

                    ' Exit For below skips the Close at the end of the loop, so a reader left open
                    ' by an earlier pass is closed before res is reused.
                    If Not IsNothing(res) Then
                        res.Close()
                    End If
                    res = bbdd.consulta(consulta_historico_contrato)
                    While res.Read
                        ' Reaching the maximum ends the employee loop for this date. Later dates
                        ' can set 1 again but never lower it.
                        If res.Item("is_max") = "1" Then
                            is_max = 1
                            Exit For
                        Else
                            ' A shortfall counts only when some hours are being added ("0" is
                            ' ignored) and no maximum has been hit yet, so 2 never overwrites 1.
                            If (res.Item("is_min") = "1" And h_normales <> "0") And is_max <> 1 Then
                                is_max = 2
                            End If
                        End If
                    End While
                    res.Close()
                End If
            Next
        Next
        ' Closes the reader left open when the last pass ended through Exit For.
        If Not IsNothing(res) Then
            res.Close()
        End If
        bbdd.cerrarConexion()
        Return is_max
    End Function

    ''' <summary>
    ''' Returns the first employee key whose id_historico_contrato is empty or missing, meaning no
    ''' contract was found for it, or "-1" when every employee has one.
    ''' </summary>
    Private Function comprobarEstadoEmpleados(lista_empleados As List(Of String)) As String

        For Each row As String In lista_empleados
            If empleados_ids(row)("id_historico_contrato") = Nothing Or empleados_ids(row)("id_historico_contrato") = "" Then
                Return (row)
            End If
        Next

        Return "-1"
    End Function

    ''' <summary>
    ''' For the date in fechaSelect, looks for a work centre of each employee that has no
    ''' horas_convenio row with a hora_min for that kind of day. It returns that centre's name for
    ''' the first employee that has one, or "1" when all centres are configured.
    ''' </summary>
    Private Function comprobarHorasCalendario(lista_empleados As List(Of String)) As String
        For Each row As String In lista_empleados
            Dim bbdd As New BBDD
            If Not bbdd.isOpen() Then bbdd.abrirConexion()
            ' A convenio holiday turns the day type into 3. The joined limits come from a
            ' weekday-specific row of type 1, or a row with no weekday of type 3 (holiday) or 2.
            ' The grouping is 'Extras' on holidays and type 2 days, and 'Convencionales'
            ' otherwise. id_centro_trabajo is pasted into IN(...) as is, so it may hold a
            ' comma-separated list.
            Dim consultaCalendario As MySqlDataReader = bbdd.consulta("SELECT 
		                                                        f.fecha,
		                                                        IF( fc.id_festivo IS NOT NULL, 3, td.id_tipo_dia) AS id_tipo_dia,
		                                                        ct.centro_trabajo,
		                                                        h.hora_min AS hora_min
                                                        FROM fechas AS f 
                                                        LEFT JOIN centros_trabajo As ct ON 1=1
                                                        LEFT JOIN festivos_convenio AS fc ON fc.fecha = f.fecha AND (fc.id_centro_trabajo = ct.id_centro_trabajo OR fc.id_centro_trabajo IS NULL)
                                                        LEFT JOIN dias_semana AS d ON d.id_dia_semana = f.id_dia_semana
                                                        LEFT JOIN tipos_dia AS td On td.id_tipo_dia = d.id_tipo_dia
                                                        LEFT JOIN (
	                                                        SELECT
		                                                        hco.id_centro_trabajo,
		                                                        hco_d.id_dia_semana,
		                                                        hco.id_tipo_dia,
		                                                        hco.tipo_agrupacion,
		                                                        hco.hora_min,
		                                                        hco.hora_max
	                                                        FROM horas_convenio AS hco
	                                                        LEFT JOIN horas_convenio_dias AS hco_d ON hco_d.id_hora_conv = hco.id_hora_conv
	                                                        WHERE (hco.f_ini <= '" & fechaSelect & "' AND (hco.f_fin >= '" & fechaSelect & "' OR hco.f_fin IS NULL))
                                                        ) AS h ON ((h.id_dia_semana = f.id_dia_semana AND h.id_tipo_dia = 1) OR (h.id_dia_semana IS NULL AND h.id_tipo_dia = IF( fc.id_festivo IS NOT NULL, 3, 2))) AND h.id_centro_trabajo = ct.id_centro_trabajo AND h.tipo_agrupacion = IF( fc.id_festivo IS NOT NULL OR td.id_tipo_dia = 2, 'Extras', 'Convencionales')
                                                        WHERE f.fecha >= '" & fechaSelect & "' AND f.fecha <= '" & fechaSelect & "' AND ct.id_centro_trabajo IN (" & empleados_ids(row)("id_centro_trabajo") & ") And h.hora_min Is NULL")

            ' The first row found is returned at once. Any row means a centre with no
            ' minimum-hours rule for that day.
            While consultaCalendario.Read
                Return consultaCalendario.Item("centro_trabajo")
            End While
            consultaCalendario.Close()
            bbdd.cerrarConexion()
        Next
        Return "1"
    End Function
    ''' <summary>
    ''' Starts the form on the date of the last entry this user (_auth_id) created: the newest
    ''' fh_creacion_picaje, ties broken by the highest id_hist_picaje. A MySQL zero date falls back
    ''' to today. With no previous entry it uses the 1st of the previous month, except in January,
    ''' which keeps month 1 of the current year; so March 2024 gives 1/2/2024.
    ''' </summary>
    Private Sub inicializarFecha()
        Dim bbdd As New BBDD()
        Dim fecha As String = ""
        If Not bbdd.isOpen() Then bbdd.abrirConexion()
        Dim res As MySqlDataReader = bbdd.consulta("Select 
	                            h.f_picaje As fecha  
                            FROM historico_picajes AS h
                            WHERE h.fh_creacion_picaje = (SELECT MAX(h2.fh_creacion_picaje) FROM historico_picajes AS h2 WHERE h2.id_empleado_creacion = " & _auth_id & ")
                            ORDER BY h.id_hist_picaje DESC LIMIT 1")
        While res.Read
            ' A zero date ("0000-00-00") cannot be formatted as a real date, so today is used
            ' instead.
            If res.Item("fecha").ToString().Contains("0000-00-00") Then
                fecha = Format(Date.Now.Date, "dd/MM/yyyy")
            Else
                fecha = Format(res.Item("fecha"), "dd/MM/yyyy")
            End If
        End While
        res.Close()
        bbdd.cerrarConexion()

        ' The three ValueChanged handlers are detached while day, month and year are written one
        ' at a time. Otherwise each write would run the wrap logic and restart the workers on a
        ' half-set date.
        RemoveHandler ano.ValueChanged, AddressOf ano_ValueChanged
        RemoveHandler dia.ValueChanged, AddressOf dia_ValueChanged
        RemoveHandler mes.ValueChanged, AddressOf mes_ValueChanged
        If fecha <> "" Then
            dia.Text = fecha.Split("/")(0)
            mes.Text = fecha.Split("/")(1)
            ano.Text = fecha.Split("/")(2)
        Else
            ' Day 1 is always valid, so no month-length check is needed on this path.
            dia.Text = 1
            mes.Text = IIf(Date.Now.Date.Month = 1, Date.Now.Date.Month, Date.Now.Date.Month - 1)
            ano.Text = Date.Now.Date.Year
        End If

        ' Only the holiday check is started here. The handlers are reattached after it starts, and
        ' the employee and report workers are left to later date changes.
        If festivo_worker.IsBusy Then
            festivo_worker.CancelAsync()
            While festivo_worker.IsBusy
                Application.DoEvents()
            End While
            festivo_worker.RunWorkerAsync()
        Else
            festivo_worker.RunWorkerAsync()
        End If
        AddHandler ano.ValueChanged, AddressOf ano_ValueChanged
        AddHandler mes.ValueChanged, AddressOf mes_ValueChanged
        AddHandler dia.ValueChanged, AddressOf dia_ValueChanged
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. It builds the date from the controls unpadded, so 5 March 2024 is
    ''' "2024-3-5", and checks it for the employee in emplPick. Cancellation is checked only once,
    ''' before the query runs.
    ''' </summary>
    Private Sub festivo_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles festivo_worker.DoWork
        Dim fecha_ As New List(Of String)
        abrirAsincrona()

        fecha_.Add(ano.Text & "-" & mes.Text & "-" & dia.Text)
        If festivo_worker.CancellationPending Then
            e.Cancel = True
        Else
            comprobarFechaFestiva(fecha_, e, emplPick)
        End If
    End Sub
    ''' <summary>
    ''' Reading e.Result after a cancelled run throws InvalidOperationException. The empty generic
    ''' Catch absorbs it, so a cancelled check leaves the label and is_festivo as they were. Any
    ''' other exception is also ignored here, except a MySqlException, which is logged.
    ''' </summary>
    Private Sub festivo_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles festivo_worker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
        Else
            Try
                ' "0" is passed as the centre when no employee is selected or the employee table
                ' is not loaded yet.
                Dim id_centro_trabajo As String = "0"

                If Not IsNothing(empleados_ids) Then
                    If empleados.Text <> "" Then
                        id_centro_trabajo = empleados_ids(empleados.Text)("id_centro_trabajo")
                    End If
                End If
                ' Both branches refresh bloquearTiposHoras, so the allowed hour types always
                ' follow the current festive state and the current tipos_horas_asunto.
                If CBool(e.Result) = True Then
                    festivo.Text = "Festivo"
                    is_festivo = 1
                    bloquearTiposHoras(id_centro_trabajo, tipos_horas_asunto, is_festivo)
                Else
                    festivo.Text = ""
                    is_festivo = 0
                    bloquearTiposHoras(id_centro_trabajo, tipos_horas_asunto, is_festivo)
                End If
            Catch ex As MySqlException
                err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Fecha Festiva", Nothing, Nothing, ex.Number)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets e.Result to True when any listed date is festive for the employee: the date's day type
    ''' is 2, or there is a convenio holiday that is global or belongs to the centre the employee
    ''' worked at on that date.
    ''' </summary>
    Private Sub comprobarFechaFestiva(lista_fecha As List(Of String), ByRef e As DoWorkEventArgs, cod_empleado_sel As String)

        ' False is the default, so a date missing from the fechas table, which returns no rows,
        ' counts as a normal day.
        e.Result = False
        Dim bbdd As New BBDD
        If Not bbdd.isOpen() Then bbdd.abrirConexion()
        For Each fecha As String In lista_fecha
            ' The LEFT JOIN plus "hc.id_historico_contrato IS NULL" keep the date row when the
            ' employee has no contract at all. In that case only the day type and global holidays
            ' decide the result.
            Dim consulta_validacion As String = "SELECT if(td.id_tipo_dia = 2 OR fes.id_festivo IS NOT NULL, 1, 0) AS is_festivo FROM fechas As f " &
            "INNER JOIN dias_semana As d ON d.id_dia_semana = f.id_dia_semana " &
            "INNER JOIN tipos_dia AS td ON td.id_tipo_dia = d.id_tipo_dia " &
            "LEFT JOIN historico_contratos AS hc ON hc.cod_empleado= " & cod_empleado_sel & " " &
            "LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= f.fecha AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL) " &
            "LEFT JOIN festivos_convenio AS fes On fes.fecha = f.fecha AND (fes.id_centro_trabajo IS NULL OR fes.id_centro_trabajo = cct.id_centro_trabajo) " &
            "WHERE f.fecha = '" & fecha & "' AND (hc.id_historico_contrato IS NULL OR (hc.f_alta <= '" & fecha & "' AND (hc.f_baja IS NULL OR '" & fecha & "' <= hc.f_baja)))"
            Dim result As MySqlDataReader = bbdd.consulta(consulta_validacion)
            While result.Read
                ' The first festive date ends the whole date loop.
                If result.Item("is_festivo") = "1" Then
                    e.Result = True
                    Exit For
                End If
            End While
            result.Close()
        Next

        bbdd.cerrarConexion()
    End Sub
    ''' <summary>
    ''' Same test as comprobarFechaFestiva, but it returns the flag instead of writing into
    ''' DoWorkEventArgs. Database and other errors are logged, and the function then returns
    ''' whatever was found before the failure (False if nothing).
    ''' </summary>
    Private Function comprobarFechaFestiva2(lista_fecha As List(Of String), cod_empleado_sel As String) As Boolean
        Dim festivo As Boolean = False
        Dim bbdd As New BBDD
        Try


            If Not bbdd.isOpen() Then bbdd.abrirConexion()
            For Each fecha As String In lista_fecha
                Dim consulta_validacion As String = "SELECT if(td.id_tipo_dia = 2 OR fes.id_festivo IS NOT NULL, 1, 0) AS is_festivo FROM fechas As f " &
                    "INNER JOIN dias_semana As d ON d.id_dia_semana = f.id_dia_semana " &
                    "INNER JOIN tipos_dia AS td ON td.id_tipo_dia = d.id_tipo_dia " &
                    "LEFT JOIN historico_contratos AS hc ON hc.cod_empleado= " & cod_empleado_sel & " " &
                    "LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= f.fecha AND (f.fecha <= cct.f_fin OR cct.f_fin IS NULL) " &
                    "LEFT JOIN festivos_convenio AS fes On fes.fecha = f.fecha AND (fes.id_centro_trabajo IS NULL OR fes.id_centro_trabajo = cct.id_centro_trabajo) " &
                    "WHERE f.fecha = '" & fecha & "' AND (hc.id_historico_contrato IS NULL OR (hc.f_alta <= '" & fecha & "' AND (hc.f_baja IS NULL OR '" & fecha & "' <= hc.f_baja)))"
                Dim result As MySqlDataReader = bbdd.consulta(consulta_validacion)
                While result.Read
                    If result.Item("is_festivo") = "1" Then
                        festivo = True
                        Exit For
                    End If
                End While
                result.Close()
            Next
            bbdd.cerrarConexion()
        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Fecha Festiva 2", Nothing, Nothing, ex.Number)
        Catch e As Exception
            err.getError(_auth_id, Nothing, "Exception", e.Message, "Fecha Festiva 2", Nothing, Nothing, 0)
        End Try
        Return festivo
    End Function
    ''' <summary>
    ''' Moves the date fields forward one day using the month lengths in meses. For example, 28 Feb
    ''' 2023 becomes 1 Mar, and 31 Dec becomes 1 Jan of the next year; the year is not checked
    ''' against leap rules here, only meses(2) as last set.
    ''' </summary>
    Private Sub incrementarDia()
        dia.Text = Integer.Parse((dia.Text)) + 1
        If Integer.Parse(dia.Text) > meses(Integer.Parse(mes.Text)) Then
            dia.Text = 1
            If Integer.Parse(mes.Text) = 12 Then
                mes.Text = 1
                ano.Text = Integer.Parse(ano.Text) + 1
            Else
                mes.Text = Integer.Parse(mes.Text) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Items have the form "asunto-subasunto"; only the first two parts of the split are used.
    ''' </summary>
    Private Sub lista_asuntos_Click(sender As Object, e As EventArgs) Handles lista_asuntos.Click
        If lista_asuntos.SelectedIndex >= 0 Then
            AsuntoSel = lista_asuntos.Items(lista_asuntos.SelectedIndex)
            Dim array_asunto As String() = AsuntoSel.Split("-")
            ' asunto_TextChanged is detached so that writing the chosen code into asunto does not
            ' raise it.
            RemoveHandler asunto.TextChanged, AddressOf asunto_TextChanged
            asunto.Text = array_asunto(0)
            AddHandler asunto.TextChanged, AddressOf asunto_TextChanged
            lista_asuntos.Items.Clear()
            lista_asuntos.Hide()
            ' An item with no "-" has no subasunto part, so subasunto is set to 0.
            If array_asunto.Length > 1 Then
                subasunto.Text = array_asunto(1)
            Else
                subasunto.Text = 0
            End If
            ' Extra subject information is only loaded when creating new entries; with ids to
            ' modify it is left alone.
            If _idsModificar.Count = 0 Then
                cargarInformacionExtra(asuntos_ids(AsuntoSel)("id_subasunto"), AsuntoSel)
            End If

        End If
    End Sub

    'DATOS DEL ASUNTO ELEGIDO: ESTADO, INFORMACION, LISTADO DE SUS SUBASUNTOS Y TIPOS DE HORAS PERMITIDOS
    Private Sub cargarInformacionExtra(id_subasunto As String, cod_subasunto As String)
        ' The fields read here come from asuntos_ids under the full code (for example "A12-3"), so
        ' the code must be a key there or the lookup fails.
        Dim asunto_padre As String = asuntos_ids(cod_subasunto)("asunto_padre")
        estado_asunto.Text = asuntos_ids(cod_subasunto)("estado_asunto_libro")
        ' tipos_horas_asunto is read by the festive worker on completion, so it must be assigned
        ' before that worker is restarted below.
        tipos_horas_asunto = asuntos_ids(cod_subasunto)("ids_tipos_horas_permitidos").Split(",")

        lista_subasuntos.Items.Clear()
        For Each cod As String In todosAsuntos
            If asuntos_ids(cod)("asunto_padre") = asunto_padre Then
                ' Sibling codes sharing asunto_padre are listed by the part after their first "-",
                ' or "0" when there is none. IIf evaluates both branches, but with no "-" IndexOf
                ' gives -1 and Substring(0) still succeeds.
                lista_subasuntos.Items.Add(IIf(cod.Contains("-"), cod.Substring(cod.IndexOf("-") + 1), "0"))
            End If
        Next
        subasunto.Enabled = True

        Dim bd As New BBDD
        If Not bd.isOpen Then bd.abrirConexion()
        ' Fills the subject name and division from the id. If several rows come back the last one
        ' wins, and with none the labels keep their old text.
        Using cmd As New MySqlCommand("SELECT s.nombre_subasunto, d.division FROM subasuntos AS s LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto LEFT JOIN divisiones AS d ON d.id_division = a.id_division WHERE s.id_subasunto = @id_subasunto", bd.conexion)
            cmd.Parameters.AddWithValue("@id_subasunto", id_subasunto)
            Using r = cmd.ExecuteReader()
                While r.Read
                    nombre_asunto.Text = r.Item("nombre_subasunto") & ""
                    tipo_asunto_label.Text = r.Item("division") & ""
                End While
            End Using
        End Using
        bd.cerrarConexion()

        'LOS TIPOS DE HORAS SE BLOQUEAN AL TERMINAR LA COMPROBACION DEL FESTIVO
        If festivo_worker.IsBusy Then
            festivo_worker.CancelAsync()
            While festivo_worker.IsBusy
                Application.DoEvents()
            End While
            festivo_worker.RunWorkerAsync()
        Else
            festivo_worker.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Enter does the same as a click, but asunto_TextChanged stays attached here and the list
    ''' items are not cleared.
    ''' </summary>
    Private Sub lista_asuntos_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_asuntos.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' With nothing selected the first item is taken; an empty list makes SelectedIndex = 0
            ' throw.
            If lista_asuntos.SelectedItem = Nothing Then
                lista_asuntos.SelectedIndex = 0
            End If
            AsuntoSel = lista_asuntos.SelectedItem.ToString

            Dim array_asunto As String() = AsuntoSel.Split("-")
            asunto.Text = array_asunto(0)
            lista_asuntos.Hide()
            If array_asunto.Length > 1 Then
                subasunto.Text = array_asunto(1)
            Else
                subasunto.Text = 0
            End If
            If _idsModificar.Count = 0 Then
                cargarInformacionExtra(asuntos_ids(AsuntoSel)("id_subasunto"), AsuntoSel)
            End If

        End If
    End Sub
End Class
