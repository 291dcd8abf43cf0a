Imports System.ComponentModel
Imports MySqlConnector
Imports System.Threading

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ' VARIABLES

    Private Sub cargarPicaje_work_DoWork(sender As Object, e As DoWorkEventArgs) Handles cargarPicaje_work.DoWork

        ' Any database or parsing error is caught here and reported through err.getError with the
        ' context "Carga Picaje". Because the exception is swallowed, the worker never ends with
        ' e.Error set, and RunWorkerCompleted still fills the form with whatever fields were
        ' assigned before the failure.
        Try
            ' A new BBDD object is opened only when isOpen reports it closed. The same object runs
            ' the query and is closed after the reader.
            Dim bbdd As New BBDD
            If Not bbdd.isOpen Then
                bbdd.abrirConexion()
            End If
            ' Looks up one historico_picajes entry by the id passed to RunWorkerAsync. The id goes
            ' through Convert.ToInt64 before it is concatenated, so only a number reaches the SQL
            ' text. The LEFT JOIN on desglose_picaje gives one row per hour-type breakdown of that
            ' entry, so several rows can come back that differ only in id_tipo_hora_old and
            ' horas_old. The employee is taken from the contract when one joins, otherwise from
            ' the entry itself.
            Dim dr As MySqlDataReader = bbdd.consulta("SELECT 
                                        hc.id_historico_contrato AS id_historico_contrato_old,
                                        ct.centro_trabajo,
                                        CONCAT(IFNULL(tr.cod_retribucion, ''),IFNULL(hc.id_contrato, '')) AS retribucion,
                                        null AS d_i,
                                        h.id_empleado AS empleado_old,
                                        h.revision AS revision_old,
                                        h.id_subasunto AS id_subasunto_old,
                                        a.asunto AS asunto_old,
                                        su.subasunto AS subasunto_old_num,
                                        su.siglas_prev AS subasunto_old_letra,
                                        su.siglas_post AS subasunto_old_letra_post,
                                        h.f_picaje As f_picaje_old,
                                        h.observaciones AS observaciones_old,
                                        h.is_pdte_revisar AS is_pdte_revisar_old,
                                        h.id_empleado_creacion AS id_empleado_creacion_old,
                                        h.fh_creacion_picaje AS fh_creacion_picaje_old,
                                        h.id_empleado_mod AS id_empleado_mod_old,
                                        h.fh_mod AS fh_mod_old,
                                        d.id_tipo_hora AS id_tipo_hora_old,
                                        d.horas AS horas_old,
		                                IFNULL(hc.cod_empleado, h.id_empleado) AS cod_empleado ,
                                        UPPER(CONCAT(em.apellidos, ', ', em.nombre)) AS empleado_picaje,
                                        em.cod_RRHH,
                                        hc.porcentaje_jornada,
                                        UPPER(CONCAT(emp.apellidos, ', ', emp.nombre)) As responsable,
                                        emp.cod_empleado As cod_responsable,
                                        h.id_parte_hora
                                    FROM historico_picajes AS h
                                    LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato
                                    LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = h.id_hist_picaje
                                    LEFT JOIN empleados As em ON em.cod_empleado = IFNULL(hc.cod_empleado, h.id_empleado)
                                    LEFT JOIN subasuntos AS su On su.id_subasunto = h.id_subasunto
                                    LEFT JOIN asuntos AS a ON a.id_asunto = su.id_asunto
                                    LEFT JOIN tipos_retribucion AS tr ON tr.id_tipo_retribucion = null
                                    LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hc.f_alta AND (hc.f_baja <= cct.f_fin OR cct.f_fin IS NULL)
                                    LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo
                                    LEFT JOIN partes_horas AS ph ON ph.id_parte_hora = h.id_parte_hora
                                    LEFT JOIN empleados As emp ON emp.cod_empleado = ph.id_empleado_parte
                                    WHERE h.id_hist_picaje = " & Convert.ToInt64(e.Argument))
            ' horas_old is emptied before reading, so hours from a previously loaded entry are not
            ' mixed in. Each row then adds one hour type with its hours.
            horas_old.Clear()
            ' Every field except horas_old is overwritten on each row, so after the loop it holds
            ' the last row's value. All rows come from the same entry, so these values agree
            ' across rows.
            While dr.Read
                ' Appending "" turns a DBNull column into an empty string, which maps to 0 here.
                cod_empleado = IIf(dr("cod_empleado") & "" = "", 0, Long.Parse(dr("cod_empleado")))
                ' Builds the display text "(cod_RRHH) SURNAMES, NAME", uppercased by the query, or
                ' "N/A" when no employee row joined.
                empleado_picaje = IIf(dr("empleado_picaje") & "" = "", "N/A", "(" & dr("cod_RRHH") & ") " & dr("empleado_picaje"))
                ' A missing value is stored as the text "Null" rather than as an empty string;
                ' id_historico_contrato_old below is handled the same way.
                empleado_old = IIf(dr("empleado_old") & "" = "", "Null", dr("empleado_old") & "")
                ' Format gives day/month/year, and the next line reorders the three parts, so
                ' dd/MM/yyyy becomes yyyy-MM-dd. That form is later split on "-" to fill dia, mes
                ' and ano, and it is bound as @fecha.
                fecha = Format(dr("f_picaje_old"), "dd/MM/yyyy")
                fecha = fecha.Split("/")(2) + "-" + fecha.Split("/")(1) + "-" + fecha.Split("/")(0)
                ' fecha_old keeps the loaded date even if fecha is changed afterwards.
                fecha_old = fecha
                id_historico_contrato_old = IIf(dr("id_historico_contrato_old") & "" = "", "Null", dr("id_historico_contrato_old") & "")
                revision = dr("revision_old") & ""
                id_subasunto_old = dr("id_subasunto_old") & ""
                ' id_asunto holds the parsed subasunto id, or 0 when the entry has none.
                ' RunWorkerCompleted uses that 0 to skip loading subject information.
                id_asunto = If(id_subasunto_old = "", 0, Long.Parse(id_subasunto_old))
                observaciones_old = dr("observaciones_old") & ""
                is_pdte_revisar_old = dr("is_pdte_revisar_old") & ""
                id_empleado_creacion_old = dr("id_empleado_creacion_old") & ""
                fh_creacion_picaje_old = dr("fh_creacion_picaje_old") & ""
                ' Reorders the text form of the creation timestamp from "day/month/year time" into
                ' "year-month-day time". It splits on "/" and then on the space after the year, so
                ' it expects a non-empty value with that shape; no empty check guards this line.
                fh_creacion_picaje_old = fh_creacion_picaje_old.Split("/")(2).Split(" ")(0) + "-" + fh_creacion_picaje_old.Split("/")(1) + "-" + fh_creacion_picaje_old.Split("/")(0) + " " + fh_creacion_picaje_old.Split("/")(2).Split(" ")(1)
                id_empleado_mod_old = dr("id_empleado_mod_old") & ""
                fh_mod_old = dr("fh_mod_old") & ""
                ' The modification timestamp is empty for an entry that was never modified, so it
                ' is reordered the same way only when present.
                If Not fh_mod_old = "" Then : fh_mod_old = fh_mod_old.Split("/")(2).Split(" ")(0) + "-" + fh_mod_old.Split("/")(1) + "-" + fh_mod_old.Split("/")(0) + " " + fh_mod_old.Split("/")(2).Split(" ")(1) : End If
                asunto_old = dr("asunto_old") & ""
                subasunto_old_num = dr("subasunto_old_num") & ""
                subasunto_old_letra = dr("subasunto_old_letra") & ""
                subasunto_old_letra_post = dr("subasunto_old_letra_post") & ""
                ' Keyed by hour type. After loading, these values fill the hour fields through
                ' camposHoras.
                horas_old.Add(dr("id_tipo_hora_old"), dr("horas_old"))
                centro_trabajo_old = dr("centro_trabajo") & ""
                retri_old = dr("retribucion") & ""
                d_i_old = dr("d_i") & ""
                cod_RRHH_old = dr("cod_RRHH") & ""
                jornada_old = dr("porcentaje_jornada") & ""
                responsableOld = dr("responsable") & ""
                codResponsableOld = dr("cod_responsable") & ""
                parteOld = dr("id_parte_hora") & ""
            End While
            dr.Close()
            bbdd.cerrarConexion()
        Catch ex As MySqlException
            ' A MySqlException passes its server error number; any other exception passes 0.
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Carga Picaje", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Carga Picaje", Nothing, Nothing, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread once DoWork ends and copies the loaded fields into the form, making
    ''' the loaded values read-only.
    ''' </summary>
    Private Sub cargarPicaje_work_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles cargarPicaje_work.RunWorkerCompleted
        ' The error and cancelled cases do nothing and leave the form as it was.
        If Not e.Error Is Nothing Then
        ElseIf e.Cancelled = True Then
        Else

            ' The change handlers are detached so that the assignments below do not run them. They
            ' are reattached once every field is filled.
            RemoveHandler dia.ValueChanged, AddressOf dia_ValueChanged
            RemoveHandler mes.ValueChanged, AddressOf mes_ValueChanged
            RemoveHandler ano.ValueChanged, AddressOf ano_ValueChanged
            RemoveHandler empleados.TextChanged, AddressOf empleados_TextChanged
            RemoveHandler asunto.TextChanged, AddressOf asunto_TextChanged
            RemoveHandler responsable.TextChanged, AddressOf responsable_TextChanged

            ' fecha is yyyy-MM-dd, so index 2 is the day, index 1 the month and index 0 the year.
            ' Nothing is set when no date was loaded.
            If fecha <> Nothing And fecha <> "" Then : dia.Text = fecha.Split("-")(2) : dia.ReadOnly = True : mes.Text = fecha.Split("-")(1) : mes.ReadOnly = True : mes.Enabled = True : ano.Text = fecha.Split("-")(0) : ano.ReadOnly = True : ano.Enabled = True : End If
            empleados.Text = empleado_picaje : empleados.ReadOnly = True
            responsable.Text = responsableOld : responsable.ReadOnly = True
            ' responsableSelect is the code that comprobarCampos requires to be non-empty before a
            ' save.
            responsableSelect = codResponsableOld
            asunto.Text = asunto_old
            ' The box shows prefix, number and suffix joined with no separator; for example "A",
            ' "12" and "" give "A12".
            subasunto.Text = subasunto_old_letra & subasunto_old_num & subasunto_old_letra_post
            asunto.ReadOnly = True
            subasunto.ReadOnly = True
            ' An entry without a subasunto has no subject information to load.
            If Not IsNothing(asuntos_ids) AndAlso id_asunto <> 0 Then
                ' Builds the asuntos_ids key: the subject, then a hyphen and the sub-subject
                ' parts, but only when a letter is present or the number is not "0". A "0" number
                ' is left out. For example, subject "100", prefix "A", number "0" and no suffix
                ' give "100-A"; with no letters and number "0" the key is just "100".
                Dim cod_subasunto As String = asunto_old & IIf(subasunto_old_letra <> "" Or subasunto_old_num <> "0" Or subasunto_old_letra_post <> "", "-" & subasunto_old_letra & IIf(subasunto_old_num <> "0", subasunto_old_num, "") & subasunto_old_letra_post, "")
                Dim id_subasunto As String = asuntos_ids(cod_subasunto)("id_subasunto")
                cargarInformacionExtra(id_subasunto, cod_subasunto)
            End If
            ' Each hour field in camposHoras is filled from horas_old by its key, with 0 hours
            ' shown as an empty box, and is then made read-only.
            For Each campo As DictionaryEntry In camposHoras
                If horas_old(campo.Key) = 0 Then
                    campo.Value("campo").Text = ""
                Else
                    campo.Value("campo").Text = horas_old(campo.Key)
                End If
                campo.Value("campo").ReadOnly = True
            Next
            ' The flag is read as text, so only "1" checks the box.
            If is_pdte_revisar_old = "1" Then : pendiente_rev.Checked = True : Else : pendiente_rev.Checked = False : End If
            notas.Text = observaciones_old : notas.ReadOnly = True
            cc.Text = centro_trabajo_old
            retribucion.Text = retri_old
            d_i.Text = d_i_old
            cod_RRHH.Text = cod_RRHH_old
            porcentaje_jornada.Text = jornada_old

            AddHandler dia.ValueChanged, AddressOf dia_ValueChanged
            AddHandler mes.ValueChanged, AddressOf mes_ValueChanged
            AddHandler ano.ValueChanged, AddressOf ano_ValueChanged
            AddHandler empleados.TextChanged, AddressOf empleados_TextChanged
            AddHandler asunto.TextChanged, AddressOf asunto_TextChanged
            AddHandler responsable.TextChanged, AddressOf responsable_TextChanged

            ' RunWorkerAsync cannot be called while the worker is busy. A running worker is
            ' therefore asked to cancel, and the message loop is pumped until it stops before the
            ' worker is started again.
            If ultimo_picaje_worker.IsBusy Then
                ultimo_picaje_worker.CancelAsync()
                While ultimo_picaje_worker.IsBusy
                    Application.DoEvents()
                End While
                ultimo_picaje_worker.RunWorkerAsync()
            Else
                ultimo_picaje_worker.RunWorkerAsync()
            End If

            Try
                ' The list of existing timesheets is built only when all three date boxes hold a
                ' value.
                If ano.Text <> "" And mes.Text <> "" And dia.Text <> "" Then
                    Dim connectionString As String
                    ' The database name depends on the environment: intranet in production,
                    ' Preproduccion otherwise. Pooling is disabled, so Close releases the
                    ' connection itself.
                    If Entorno_form.entorno = Global.ControlDeHoras.Entorno.Produccion Then
                        connectionString = "server=" & My.Settings.ServidorBD & ";port=" & My.Settings.PuertoBD & ";user id=" & My.Settings.UsuarioBD & ";password=" & My.Settings.PasswordBD & ";database=intranet;SslMode=Required;Pooling=false"
                    Else
                        connectionString = "server=" & My.Settings.ServidorBD & ";port=" & My.Settings.PuertoBD & ";user id=" & My.Settings.UsuarioBD & ";password=" & My.Settings.PasswordBD & ";database=Preproduccion;SslMode=Required;Pooling=false"
                    End If

                    Dim dbConnection As New MySqlConnection(connectionString)
                    dbConnection.Open()
                    ' With no loaded responsible, the text " -1 " is bound as @responsable instead
                    ' of an empty value.
                    Dim cod_responsable As String = ""
                    If codResponsableOld <> "" Then
                        cod_responsable = codResponsableOld
                    Else
                        cod_responsable = " -1 "
                    End If
                    ' @fecha receives fecha in yyyy-MM-dd form, which is compared with
                    ' fh_parte_hora.
                    Dim consultaSql = "SELECT DISTINCT CONCAT(ph.id_parte_hora) AS id_parte_hora FROM partes_horas AS ph WHERE ph.id_empleado_parte = @responsable AND ph.fh_parte_hora = @fecha"

                    Dim comando = New MySqlCommand()
                    comando.CommandText = consultaSql
                    comando.CommandType = CommandType.Text
                    comando.Connection = dbConnection
                    comando.Parameters.AddWithValue("@responsable", cod_responsable)
                    comando.Parameters.AddWithValue("@fecha", fecha)
                    Dim adaptador = New MySqlDataAdapter(comando)
                    Dim dataSet = New DataSet()
                    adaptador.Fill(dataSet)
                    dbConnection.Close()

                    ' A "Nuevo" row is inserted at index 0, so the list always starts with that
                    ' option. The combo is enabled only when at least one existing timesheet was
                    ' found besides it.
                    Dim dataRow As DataRow = dataSet.Tables(0).NewRow()
                    dataRow("id_parte_hora") = "Nuevo"
                    dataSet.Tables(0).Rows.InsertAt(dataRow, 0)

                    If dataSet.Tables(0).Rows.Count > 1 Then
                        cod_parte.Enabled = True
                    Else
                        cod_parte.Enabled = False
                    End If

                    ' The handler is detached while DataSource and the members are set. It is
                    ' reattached before the selection below, so that selection does run
                    ' cod_parte_SelectedIndexChanged.
                    RemoveHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged
                    cod_parte.DataSource = dataSet.Tables(0)
                    cod_parte.DisplayMember = "id_parte_hora"
                    cod_parte.ValueMember = "id_parte_hora"
                    AddHandler cod_parte.SelectedIndexChanged, AddressOf cod_parte_SelectedIndexChanged
                    ' An entry not linked to a timesheet selects "Nuevo" and sets cod_parteSelect
                    ' to 0. Otherwise the row whose id matches parteOld is selected and its value
                    ' stored; if no row matches, both stay as the binding left them.
                    If parteOld = "" Then
                        cod_parte.SelectedIndex = 0
                        cod_parteSelect = 0
                    Else
                        Dim i As Integer = 0
                        For Each row In dataSet.Tables(0).Rows
                            If row("id_parte_hora") = parteOld Then
                                cod_parte.SelectedIndex = i
                                cod_parteSelect = cod_parte.SelectedValue
                                Exit For
                            End If
                            i = i + 1
                        Next
                    End If
                End If
            Catch ex As MySqlException
                err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cods Partes Responsable", Nothing, Nothing, ex.Number)
            Catch ex As Exception
                err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cods Partes Responsable", Nothing, Nothing, 0)
            End Try
            ' getEmpleados receives 0 when alert "E" has state "4", the state that makes that
            ' alert block a save in comprobarCampos, and 1 otherwise.
            If _miCnf("E")("id_estado_alerta") = 4 Then
                todosEmpleados = empl.getEmpleados(fecha, 0, False)
            Else
                todosEmpleados = empl.getEmpleados(fecha, 1, False)
            End If

            ' Read only after getEmpleados has run for the loaded date.
            empleados_ids = empl.getIds()

        End If
    End Sub

    ''' <summary>
    ''' Starts calendario_worker and then shows frml modally with timer_act set. The worker's DoWork
    ''' has no code, so it completes without doing anything.
    ''' </summary>
    Private Sub new_calendario_Click(sender As Object, e As EventArgs) Handles new_calendario.Click

        calendario_worker.RunWorkerAsync()

        frml.timer_act = True
        frml.ShowDialog()

    End Sub

    Private Sub calendario_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles calendario_worker.DoWork

    End Sub
End Class
