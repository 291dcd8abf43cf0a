Imports System.ComponentModel
Imports System.Deployment.Internal.CodeSigning
Imports System.Globalization
Imports System.Threading
Imports CircularProgressBar
Imports ControlDeHoras.ControlErrores
Imports ControlDeHoras.Utilidades
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports MonthCalendarControl
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    'CONTIENE TODOS LOS ID_EMPL Y SUS NOMBRES
    'CONTIENE EL FORM DE ENTORNO SELECCIONADO
    'CONTIENE LA FECHA SELECCIONADA AL CREAR UN NUEVO PARTE DESDE EL CALENDARIO
    'SI ACTIVA SIGNIFICA QUE YA HA DADO ALERTA DE MAS DE 8 HORAS Y NO VUELVA A SALTAR AVISO
    'CONTIENE UN HASHTABLE DE TODOS LOS CAMPOS QUE MANEJAN HORAS EN EL FORM.
    'COD_EMPLEADO DEL USUARIO LOGGEADO EN LA APLICACION

    Private Sub partes_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles partes_worker.DoWork
        Try
            ' Runs on the worker thread; any exception is caught below, so e.Result stays Nothing
            ' and the completion handler leaves grid_partes empty.
            abrirAsincrona()


            ' With no foreman selected nothing is queried, and the grid ends up cleared.
            If responsableSelect <> "" Then

                Dim conex As New BBDD
                If Not conex.isOpen Then
                    conex.abrirConexion()
                End If

                Dim sqlQuery As String = ""

                ' Zero or -1 means no specific sheet is chosen, so every sheet of the foreman on
                ' fechaSelect is listed; a positive value lists only the sheet picked in
                ' cod_parte.
                If cod_parteSelect <= 0 Then
                    ' One row per sheet and employee. The employee comes from the clock-in itself
                    ' or, failing that, from its contract, and hours are split by grouping: only
                    ' 'Convencionales' count as normal and only 'Extras' as extra.
                    sqlQuery = "SELECT 
		                                ph.id_parte_hora,
		                                ph.fh_parte_hora,
		                                UPPER(CONCAT(IFNULL(e.apellidos, e2.apellidos), ', ', IFNULL(e.nombre, e2.nombre))) AS empleado,
		                                SUM(if(ag.tipo_agrupacion = 'Convencionales', d.horas, 0)) As total_normales,
	                                    SUM(if(ag.tipo_agrupacion = 'Extras', d.horas, 0)) As total_festivas
                                    FROM historico_picajes AS h
                                    LEFT JOIN historico_contratos As hc On hc.id_historico_contrato = h.id_historico_contrato
                                    LEFT JOIN empleados AS e ON e.cod_empleado = h.id_empleado
                                    LEFT JOIN empleados AS e2 ON e2.cod_empleado = hc.cod_empleado
                                    LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = h.id_parte_hora
                                    LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                    LEFT JOIN tipos_horas AS th On th.id_tipo_hora = d.id_tipo_hora
                                    LEFT JOIN agrupacion_tipos_horas AS ag ON ag.id_agrupacion_horas = th.id_agrupacion_tipo_hora
                                    WHERE ph.id_empleado_parte = @responsable AND ph.fh_parte_hora = @fecha GROUP BY h.id_parte_hora, IFNULL(e.cod_empleado, e2.cod_empleado)
                                    ORDER BY h.fh_creacion_picaje, h.id_parte_hora"
                Else
                    sqlQuery = "SELECT 
		                        ph.id_parte_hora,
		                        ph.fh_parte_hora,
		                        UPPER(CONCAT(IFNULL(e.apellidos, e2.apellidos), ', ', IFNULL(e.nombre, e2.nombre))) AS empleado,
		                        SUM(if(ag.tipo_agrupacion = 'Convencionales', d.horas, 0)) As total_normales,
	                            SUM(if(ag.tipo_agrupacion = 'Extras', d.horas, 0)) As total_festivas
                            FROM historico_picajes AS h
                            LEFT JOIN historico_contratos As hc On hc.id_historico_contrato = h.id_historico_contrato
                            LEFT JOIN empleados AS e ON e.cod_empleado = h.id_empleado
                            LEFT JOIN empleados AS e2 ON e2.cod_empleado = hc.cod_empleado
                            LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = h.id_parte_hora
                            LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                            LEFT JOIN tipos_horas AS th On th.id_tipo_hora = d.id_tipo_hora
                            LEFT JOIN agrupacion_tipos_horas AS ag ON ag.id_agrupacion_horas = th.id_agrupacion_tipo_hora
                            WHERE h.id_parte_hora = @id_parte GROUP BY h.id_parte_hora, IFNULL(e.cod_empleado, e2.cod_empleado)
                            ORDER BY h.fh_creacion_picaje, h.id_parte_hora"
                End If

                Dim conectionString As String
                ' The adapter opens and closes its own connection from this string during Fill, so
                ' the BBDD object is used here for its connection string.
                conectionString = conex.conectionString

                Dim DBdataAdapter As MySqlConnector.MySqlDataAdapter

                Dim BSdataSource As BindingSource
                BSdataSource = New BindingSource()
                DBdataAdapter = New MySqlConnector.MySqlDataAdapter(sqlQuery, conectionString)
                DBdataAdapter.SelectCommand.Parameters.AddWithValue("@responsable", responsableSelect)
                DBdataAdapter.SelectCommand.Parameters.AddWithValue("@fecha", fechaSelect)
                ' All three parameters are added whichever query was chosen, since each query text
                ' names only the ones it needs.
                DBdataAdapter.SelectCommand.Parameters.AddWithValue("@id_parte", cod_parte.SelectedValue)

                Dim DBcommandBuilder As MySqlConnector.MySqlCommandBuilder
                DBcommandBuilder = New MySqlConnector.MySqlCommandBuilder(DBdataAdapter)

                conex.cerrarConexion()

                Dim dt As New DataTable
                ' Invariant culture keeps the table's formatting and comparisons independent of
                ' the user's regional settings.
                dt.Locale = System.Globalization.CultureInfo.InvariantCulture
                DBdataAdapter.Fill(dt)

                BSdataSource.DataSource = dt
                ' The BindingSource is handed back through e.Result and bound to the grid on the
                ' UI thread in RunWorkerCompleted.
                e.Result = BSdataSource

            End If
        Catch ex As MySqlException

            ' Errors are reported through err.getError with the section label and, for MySQL, the
            ' server error number.
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Partes Responsable", Nothing, Nothing, ex.Number)

        Catch ex As Exception

            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Partes Responsable", Nothing, Nothing, Nothing)

        End Try
    End Sub

    Private Sub partes_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles partes_worker.RunWorkerCompleted


        ' Unbinding and clearing the columns first stops columns and headers of a previous result
        ' from staying on screen when the new load fails or returns nothing.
        grid_partes.DataSource = Nothing
        grid_partes.Refresh()
        grid_partes.Columns.Clear()

        If e.Error IsNot Nothing Or e.Result Is Nothing Then


        Else

            grid_partes.DataSource = e.Result

            ' Column indexes follow the SELECT order of partes_worker: sheet id, sheet date,
            ' employee, normal total, extra total.
            grid_partes.Columns(0).HeaderText = "Cod.Parte"
            grid_partes.Columns(0).Width = 70
            grid_partes.Columns(0).SortMode = DataGridViewColumnSortMode.Automatic

            grid_partes.Columns(1).HeaderText = "F.Parte"
            grid_partes.Columns(1).Width = 120
            grid_partes.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic

            grid_partes.Columns(2).HeaderText = "Empleado"
            grid_partes.Columns(2).Width = 230
            grid_partes.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic

            grid_partes.Columns(3).HeaderText = "T.Normales"
            grid_partes.Columns(3).Width = 70
            grid_partes.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic

            grid_partes.Columns(4).HeaderText = "T.Extras"
            grid_partes.Columns(4).Width = 70
            grid_partes.Columns(4).SortMode = DataGridViewColumnSortMode.Automatic

            grid_partes.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid_partes.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font(grid_partes.Font.FontFamily, 7, FontStyle.Bold)


            ' -1 marks a load where the sheet dropdown has not been filled yet; once filled,
            ' cod_parteSelect holds a chosen id or 0, so later reloads skip this block.
            If cod_parteSelect = -1 Then

                Try

                    'SI LOS CAMPOS DE AÑO MES Y DIA DE LA REVISION DE HORAS TIENEN ALGO DENTRO
                    If ano.Text <> "" And mes.Text <> "" And dia.Text <> "" Then

                        Dim query As String
                        Dim conectionString As String
                        If Entorno_form.entorno = Global.ControlDeHoras.Entorno.Produccion Then
                            ' The database name depends on the environment chosen in Entorno_form;
                            ' server, port and credentials come from the application settings.
                            conectionString = "server=" & My.Settings.ServidorBD & ";port=" & My.Settings.PuertoBD & ";user id=" & My.Settings.UsuarioBD & ";password=" & My.Settings.PasswordBD & ";database=intranet;SslMode=Required;Pooling=false"
                        Else
                            conectionString = "server=" & My.Settings.ServidorBD & ";port=" & My.Settings.PuertoBD & ";user id=" & My.Settings.UsuarioBD & ";password=" & My.Settings.PasswordBD & ";database=Preproduccion;SslMode=Required;Pooling=false"
                        End If


                        Dim conex As New MySqlConnection(conectionString)
                        conex.Open()

                        ' CONCAT makes the id column text, which lets the "Nuevo" row below sit in
                        ' the same column as the numeric ids.
                        query = "SELECT DISTINCT CONCAT(ph.id_parte_hora) AS id_parte_hora FROM partes_horas AS ph  WHERE ph.id_empleado_parte = @responsable AND ph.fh_parte_hora = @fecha"

                        'COMANDO LA BUSQUEDA PARA RELLENAR EL DROPDOWN
                        Dim listCod = New MySqlCommand
                        listCod.CommandText = query
                        listCod.CommandType = CommandType.Text
                        listCod.Connection = conex
                        listCod.Parameters.AddWithValue("@responsable", responsableSelect)
                        listCod.Parameters.AddWithValue("@fecha", fechaSelect)
                        Dim dataADlist = New MySqlDataAdapter(listCod)
                        Dim dsList = New DataSet
                        dataADlist.Fill(dsList)
                        conex.Close()

                        'CREO UN NUEVO ROW AL USUARIO PARA RELLENAR EL DROPDOWN Y COLOCO ESTE ROW EN LA POSICION 0 DE LA TABLA
                        Dim NuevoCodsAdd As DataRow = dsList.Tables(0).NewRow()
                        ' "Nuevo" is always row 0, so the table holds the existing sheet ids plus
                        ' one.
                        NuevoCodsAdd("id_parte_hora") = "Nuevo"
                        dsList.Tables(0).Rows.InsertAt(NuevoCodsAdd, 0)

                        ' More than one row means at least one sheet already exists; with only
                        ' "Nuevo" the dropdown stays disabled.
                        If dsList.Tables(0).Rows.Count > 1 Then
                            cod_parte.Enabled = True
                        Else
                            cod_parte.Enabled = False
                        End If

                        'ARRANCO EL PROCESO PARA RELLENAR EL DROPDOWN Y DESHABILITO EL PROCESO DE SELECCION PARA QUE NO SE ACTIVE
                        RemoveHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged
                        ' Binding a data source changes the selection, which would run
                        ' cod_parte_SelectedIndexChanged during the fill; the handler is detached
                        ' around these three lines.
                        cod_parte.DataSource = dsList.Tables(0)
                        cod_parte.DisplayMember = "id_parte_hora"
                        cod_parte.ValueMember = "id_parte_hora"
                        'AGREGO EN EL DROPDOWN EL ROW QUE AÑADI (NUEVO)
                        AddHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged

                        'SI EL NUMERO DE ROWS ES MAYOR QUE 1 SELECCIONO EL ULTIMO ROW (ROW CON ID DEL PARTE MAS ALTO)
                        If dsList.Tables(0).Rows.Count > 1 Then
                            ' This assignment happens after the handler is attached again, so it
                            ' does reach cod_parte_SelectedIndexChanged. With three ids returned
                            ' the table has four rows and index 3, the last id the query returned,
                            ' is chosen.
                            cod_parte.SelectedIndex = dsList.Tables(0).Rows.Count - 1
                            cod_parteSelect = cod_parte.SelectedValue
                        Else
                            ' 0 means no existing sheet, which is also the value that makes
                            ' partes_worker list by foreman and date.
                            cod_parteSelect = 0
                        End If

                    End If

                Catch ex As MySqlException
                    ' Dropdown errors are reported under their own section label, separate from
                    ' the grid load.
                    err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cods Partes Responsable", Nothing, Nothing, ex.Number)
                Catch ex As Exception
                    err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cods Partes Responsable", Nothing, Nothing, Nothing)
                End Try

            End If

        End If

    End Sub

    Private Sub lock_responsable_Click(sender As Object, e As EventArgs) Handles block_responsable.Click

        ' Toggles whether the foreman field can be edited and switches the padlock image to match.
        If responsable.Enabled Then
            responsable.Enabled = False
            block_responsable.Image = My.Resources.candadoCerrado
        Else
            responsable.Enabled = True
            block_responsable.Image = My.Resources.candadoAbierto
        End If

    End Sub


    Private Sub lock_empleado_Click(sender As Object, e As EventArgs) Handles lock_empleado.Click

        ' Same toggle for the employee field and its padlock.
        If empleados.Enabled Then
            empleados.Enabled = False
            lock_empleado.Image = My.Resources.candadoCerrado
        Else
            empleados.Enabled = True
            lock_empleado.Image = My.Resources.candadoAbierto
        End If

    End Sub

    Private Sub empleados_TextChanged(sender As Object, e As EventArgs) Handles empleados.TextChanged

        ' Filtering starts at two characters; a single character does nothing, and an empty field
        ' clears the employee details.
        If sender.Text.ToString.Count > 1 Then

            ' Each space-separated word must appear, case-insensitively, somewhere in the entry.
            ' For "gar an" only entries containing both "gar" and "an" remain.
            Dim arraySentencia = empleados.Text.ToLower.Split(" "c)
            lista_autocomplete.Items.Clear()

            Dim lista = todosEmpleados.ToArray
            For Each cv As String In arraySentencia
                If cv <> "" Then
                    lista = lista.Where(Function(s) s.ToLower.Contains(cv)).Distinct.ToArray
                End If
            Next


            'SI SOLO QUEDA UN EMPLEADO ENTONCES RELLENA EL CAMPO DE EMPLEADOS Y SELECCIONA AL EMPLEADO, SI NO
            'SIGUE BUSCANDO
            If lista.Count = 1 Then

                ' A single match is selected and chosen at once, so the user need not click it.
                lista_autocomplete.Items.AddRange(lista)
                lista_autocomplete.SetSelected(0, True)
                elegirEmpleado()

                'OCULTO LA LISTA VISIBLE
                lista_autocomplete.Hide()


            ElseIf lista.Count = 0 Then
                'BORRO LA ULTIMA LETRA
                empleados.Text = empleados.Text.Remove(empleados.Text.Length - 1)
                ' Removing the last character sets Text again, which re-runs this handler on the
                ' shorter text; the caret is then put back at the end.
                empleados.Select(empleados.Text.Length, 0)
            Else
                lista_autocomplete.Items.AddRange(lista)
                ' Several matches are shown for the user to click, handled by
                ' lista_autocomplete_Click.
                lista_autocomplete.Show()
                lista_autocomplete.BringToFront()
            End If

            'AJUSTO LA LISTA
            lista_autocomplete.Height = lista_autocomplete.ItemHeight * (lista_autocomplete.Items.Count + 1)

        ElseIf sender.Text.ToString.Count = 0 Then

            ' Empties every field that depends on the chosen employee.
            limpiarCamposAnidados()

        End If

    End Sub

    ''' <summary>
    ''' Resets all fields filled by rellenarCampos and the day's clock-in grid, using "-" for labels
    ''' and "" for text boxes, and re-enables listado_empleados, which elegirEmpleado disables.
    ''' </summary>
    Private Sub limpiarCamposAnidados()
        cod_RRHH.Text = ""
        porcentaje_jornada.Text = ""
        cc.Text = ""
        d_i.Text = ""
        retribucion.Text = ""
        baja.Text = ""
        fecha_contrato.Text = "-"
        grid_picaje_dia.DataSource = Nothing
        grid_picaje_dia.Refresh()
        total_convencionales.Text = "-"
        total_otras.Text = "-"
        tlf_empleado.Text = "-"
        email_empleado.Text = "-"
        listado_empleados.Enabled = True
    End Sub

    Private Sub elegirEmpleado()

        ' Stops the running background work before a new employee loads, so results for the
        ' previous employee do not arrive afterwards.
        cerrarAsincronas()

        ' Nothing happens unless an entry in the list is selected.
        If lista_autocomplete.SelectedIndex >= 0 Then

            'ES MUY IMPORTANTE NO DEJAR ESPACIOS AL FINAL DE LA SENTENCIA
            Dim inicio_busqueda = lista_autocomplete.SelectedItem.ToString.IndexOf(" ") + 1
            ' The cut starts after the first space; with no space IndexOf returns -1, the start
            ' becomes 0 and the whole text is kept. For "12 AB CD" the start is 3 and the cut is
            ' "AB CD".
            Dim longitud_busqueda = lista_autocomplete.SelectedItem.ToString.Length - inicio_busqueda
            Dim nombre_cut As String = lista_autocomplete.SelectedItem.ToString.Substring(inicio_busqueda, longitud_busqueda)
            Dim nombre_entero As String = lista_autocomplete.SelectedItem.ToString

            'DESHABILITO EL CAMBIO DE TEXTO PARA QUE NO ACTIVE EL AUTOCOMPLETE PENDIENTE A LAS SIGUIENTES DIRECTIVAS
            RemoveHandler empleados.TextChanged, AddressOf Me.empleados_TextChanged

            ' The full entry text is written because rellenarCampos looks it up as a key in
            ' empleados_ids.
            empleados.Text = nombre_entero
            ' Read-only stops further typing from starting a new search; limpiarCamposAnidados is
            ' what clears the details again.
            empleados.ReadOnly = True
            empleados.BackColor = Color.White

            'VUELVO A HABILITAR EL CAMBIO DE TEXTO YA QUE HE ACABADO DE MOVER INFO
            AddHandler empleados.TextChanged, AddressOf Me.empleados_TextChanged

            listado_empleados.Enabled = False
            lista_autocomplete.Items.Clear()
            lista_autocomplete.Hide()

            'RESET ALERTA AVISO DE SOBREPASO DE HORAMAX EMPLEADO
            alertaActiva = False

            ' Runs only after the text is set, since rellenarCampos reads empleados.Text.
            rellenarCampos()

        End If

    End Sub

    ''' <summary>
    ''' A click on a list entry makes the same choice as typing down to a single match.
    ''' </summary>
    Private Sub lista_autocomplete_Click(sender As Object, e As EventArgs) Handles lista_autocomplete.Click

        'CUANDO PULSO SOBRE UN ELEMENTO DE LA LISTA AUTOCOMPLETE
        elegirEmpleado()

    End Sub

    Private Sub rellenarCampos()
        'RELLENO EL RESTO DE CAMPOS BASADO EN EL EMPLEADO ELEGIDO

        'AL ELEGIR AL EMPLEADO EMPIEZA TODO EL PROCESO DE CAMBIO DE EMPLEADO
        'YA QUE EN BD TENDRIAMOS UNA ENTRADA EN LA TABLA EMPLEADOS POR CADA
        'CAMBIO DE ROL/PERSONA EN LA EMPRESA

        If empleados_ids.ContainsKey(empleados.Text) Then

            ' Appending "" turns a missing value (Nothing) into an empty string before it reaches
            ' the text box.
            cc.Text = empleados_ids(empleados.Text)("centro_trabajo") & ""
            retribucion.Text = empleados_ids(empleados.Text)("retribucion") & ""
            d_i.Text = empleados_ids(empleados.Text)("d_i") & ""
            cod_RRHH.Text = empleados_ids(empleados.Text)("cod_RRHH") & ""
            porcentaje_jornada.Text = empleados_ids(empleados.Text)("porcentaje_jornada") & ""
            ' -1 is used only when the text is empty; otherwise the employee code comes from the
            ' dictionary entry.
            emplPick = IIf(empleados.Text = "", "-1", empleados_ids(empleados.Text)("cod_empleado"))

            'EN EL CASO DE QUE EXISTA UNA ENTRADA DE FECHA LLAMO AL WORKER PARA QUE RELLENE LA TABLA DE HORAS DIARIAS
            'EN EL CASO DE QUE LA FECHA SEA VACIA NO MUESTRO RESULTADOS
            If fechaSelect <> "" Then

                ' RunWorkerAsync throws on a worker that is still busy, so a running load is
                ' cancelled and UI messages are pumped until it finishes before the new one
                ' starts.
                If eleccion_empleado_worker.IsBusy Then
                    eleccion_empleado_worker.CancelAsync()

                    Do While eleccion_empleado_worker.IsBusy
                        Application.DoEvents()
                    Loop

                    eleccion_empleado_worker.RunWorkerAsync(empleados_ids(empleados.Text)("cod_empleado"))
                Else
                    eleccion_empleado_worker.RunWorkerAsync(empleados_ids(empleados.Text)("cod_empleado"))
                End If

            End If

            tlf_empleado.Text = empleados_ids(empleados.Text)("tlf_empleado") & ""
            email_empleado.Text = empleados_ids(empleados.Text)("email") & ""

            ' The contract label reads "start - end", with "NA" for a missing end. A start with no
            ' end gives "01/02/2020 - NA ".
            If empleados_ids(empleados.Text)("f_alta") <> "" Then
                fecha_contrato.Text = empleados_ids(empleados.Text)("f_alta")
            Else
                fecha_contrato.Text = "NA "
            End If

            If empleados_ids(empleados.Text)("f_baja") <> "" Then
                fecha_contrato.Text += " - " & empleados_ids(empleados.Text)("f_baja")
            Else
                fecha_contrato.Text += " - NA "
            End If

            ' An entry without id_historico_contrato is shown as having no active contract.
            If empleados_ids(empleados.Text)("id_historico_contrato") = Nothing Then
                baja.Text = "Sin contrato activo"
            Else
                baja.Text = ""
            End If

            ' The public holiday worker is restarted the same way as the clock-in worker, and runs
            ' even when no date is selected.
            If festivo_worker.IsBusy Then
                festivo_worker.CancelAsync()

                Do While festivo_worker.IsBusy
                    Application.DoEvents()
                Loop

                festivo_worker.RunWorkerAsync()
            Else
                festivo_worker.RunWorkerAsync()
            End If

        Else
            MsgBox("Empleado no encontrado.", MsgBoxStyle.Exclamation)
            empleados.Text = ""
        End If

    End Sub

    Private Sub eleccion_empleado_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles eleccion_empleado_worker.DoWork

        Try
            abrirAsincrona()

            ' Cancellation is checked once, before any query, so a cancel request that arrives
            ' later does not stop the query already running.
            If eleccion_empleado_worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ' With no employee code an empty BindingSource is returned, so the grid is cleared
            ' without a query.
            If e.Argument <> Nothing Then

                calcularHorasDia(e.Argument, e)

            Else

                e.Result = New BindingSource

            End If

        Catch ex As MySqlException
            ' Errors are reported under "Elegir Empleado"; e.Result then stays Nothing and the
            ' grid stays empty.
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Elegir Empleado", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Elegir Empleado", Nothing, Nothing, Nothing)
        End Try

    End Sub

    'PICAJES DEL EMPLEADO EN LA FECHA SELECCIONADA, UNA FILA POR TIPO DE HORA, Y SUS TOTALES
    Private Sub calcularHorasDia(cod_empleado As Object, ByRef e As System.ComponentModel.DoWorkEventArgs)
        ' Gets one row per hour entry of the employee on fechaSelect and returns it as a
        ' BindingSource in e.Result, while summing normal and other hours into the two total
        ' labels.
        Dim conex As New BBDD
        ' The INNER JOIN leaves out clock-ins with no hour breakdown. The employee is taken from
        ' the contract when there is one and from the clock-in otherwise. The subject gets a
        ' suffix when any sub-subject part is set: subject "A1", prefix "X", number 3 and no
        ' postfix give "A1-X3".
        Dim sqlQuery As String = "SELECT
                                        h.id_hist_picaje,
                                        CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto,
                                        th.descripcion AS tipo_hora,
                                        d.horas,
                                        UPPER(CONCAT(u.apellidos, ', ', u.nombre)) AS usuario,
                                        IFNULL(h.fh_mod, h.fh_creacion_picaje) AS fecha,
                                        ag.tipo_agrupacion
                                    FROM historico_picajes AS h
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                    INNER JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                    LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = d.id_tipo_hora
                                    LEFT JOIN agrupacion_tipos_horas AS ag ON ag.id_agrupacion_horas = th.id_agrupacion_tipo_hora
                                    LEFT JOIN subasuntos AS s ON s.id_subasunto = h.id_subasunto
                                    LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto
                                    LEFT JOIN empleados AS u ON u.cod_empleado = IFNULL(h.id_empleado_mod, h.id_empleado_creacion)
                                    WHERE IFNULL(hc.cod_empleado, h.id_empleado) = @cod_empleado AND h.f_picaje = @fecha
                                    ORDER BY h.id_hist_picaje, th.id_tipo_hora"

        Dim DBdataAdapter As New MySqlConnector.MySqlDataAdapter(sqlQuery, conex.conectionString)
        DBdataAdapter.SelectCommand.Parameters.AddWithValue("@cod_empleado", cod_empleado)
        DBdataAdapter.SelectCommand.Parameters.AddWithValue("@fecha", fechaSelect)

        Dim dt As New DataTable
        dt.Locale = System.Globalization.CultureInfo.InvariantCulture
        DBdataAdapter.Fill(dt)

        ' Only 'Convencionales' rows count as normal; every other group, including a missing one,
        ' goes to "otras". For 4 h conventional, 2 h extra and 1 h with no group, the totals are 4
        ' and 3.
        Dim convencionales As Double = 0
        Dim otras As Double = 0
        For Each row As DataRow In dt.Rows
            If row("tipo_agrupacion") & "" = "Convencionales" Then
                convencionales += row("horas")
            Else
                otras += row("horas")
            End If
        Next
        total_convencionales.Text = convencionales
        total_otras.Text = otras

        Dim BSdataSource As New BindingSource
        BSdataSource.DataSource = dt
        e.Result = BSdataSource
    End Sub

    Private Sub eleccion_empleado_worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles eleccion_empleado_worker.RunWorkerCompleted

        ' The old columns are cleared so the button column is not added twice on repeated loads.
        grid_picaje_dia.DataSource = Nothing
        grid_picaje_dia.Refresh()
        grid_picaje_dia.Columns.Clear()


        If e.Error IsNot Nothing Or e.Result Is Nothing Then


        Else

            grid_picaje_dia.DataSource = e.Result

            ' The button column goes after the seven query columns, so it is index 7.
            Dim btnColumn As New DataGridViewButtonColumn
            btnColumn.Name = "acciones"
            btnColumn.HeaderText = ""
            btnColumn.Text = "Editar"
            btnColumn.UseColumnTextForButtonValue = True
            grid_picaje_dia.Columns.Add(btnColumn)

            'compruebo por si las moscas
            If e.Result.Count > 0 Then

                ' Column 0 (clock-in id) and column 6 (hour group) are hidden; they stay in the
                ' bound data.
                grid_picaje_dia.Columns(0).Visible = False

                grid_picaje_dia.Columns(1).HeaderText = "Asunto"
                grid_picaje_dia.Columns(1).Width = 75
                grid_picaje_dia.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic

                grid_picaje_dia.Columns(2).HeaderText = "Tipo Hora"
                grid_picaje_dia.Columns(2).Width = 85
                grid_picaje_dia.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic

                grid_picaje_dia.Columns(3).HeaderText = "Horas"
                grid_picaje_dia.Columns(3).Width = 47
                grid_picaje_dia.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic

                grid_picaje_dia.Columns(4).HeaderText = "Usuario Ult. Picada"
                grid_picaje_dia.Columns(4).Width = 210
                grid_picaje_dia.Columns(4).SortMode = DataGridViewColumnSortMode.Automatic

                grid_picaje_dia.Columns(5).HeaderText = "Fecha Ult. Picada"
                grid_picaje_dia.Columns(5).Width = 110
                grid_picaje_dia.Columns(5).SortMode = DataGridViewColumnSortMode.Automatic

                grid_picaje_dia.Columns(6).Visible = False

                grid_picaje_dia.Columns(7).Width = 50

                grid_picaje_dia.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                grid_picaje_dia.ColumnHeadersDefaultCellStyle.Font = New System.Drawing.Font(grid_picaje_dia.Font.FontFamily, 7, FontStyle.Bold)

                'MIRO SI HA SUPERADO LIMITE, LO LEO EN EL CONFIG DESDE DATABASE
                Dim lista_empleados_check As New List(Of String)
                ' The check is made for one employee and one date, passed as one-item lists.
                lista_empleados_check.Add(empleados.Text)
                Dim lista_fechas_check As New List(Of String)
                lista_fechas_check.Add(fechaSelect)

                Dim superadoLimite As Integer = 0

                ' With no employees loaded superadoLimite stays 0, which counts as not exceeded.
                If empleados_ids.Count > 0 Then
                    superadoLimite = comprobarHorasNormalesMax(lista_empleados_check, lista_fechas_check, "0")
                End If

                'OPCION SELECCIONADA
                If superadoLimite = 2 Then

                    ' "4" and "3" both show the configured message, as critical or plain. "2" only
                    ' paints light red the hour fields whose id_grupo is 1, and other values show
                    ' nothing. In all these cases the normal total turns red.
                    Select Case _miCnf("D")("id_estado_alerta")
                        Case "4" 'SIGNIFICA QUE BLOQUEA
                            MsgBox(_miCnf("D")("alerta"), MsgBoxStyle.Critical)
                        Case "3" 'ALERTA
                            MsgBox(_miCnf("D")("alerta"), MsgBoxStyle.OkOnly)
                        Case "2" 'PINTAR CASILLA SOLO
                            For Each n As DictionaryEntry In camposHoras
                                If n.Value("id_grupo") = 1 Then
                                    n.Value("campo").BackColor = Color.FromArgb(255, 204, 204)
                                End If
                            Next
                    End Select

                    total_convencionales.ForeColor = Color.Red
                Else
                    total_convencionales.ForeColor = Color.Black
                End If

            End If

        End If

    End Sub

End Class
