' Handles the keyboard shortcuts of the time-entry form and saves time entries to the MySQL
' database. A key-up drives field navigation, autocomplete list picking, field locking with F2 to
' F7, help and saving with F12. Saving checks the fields, then writes one entry per employee and
' date through insertarBBDD, each in its own transaction. It then resets the form with
' limpiarCampos and restarts the background workers that reload dependent data. Fields disabled
' with the function keys survive the reset, so several entries can share them.
Imports MySqlConnector
Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Central key dispatcher. Other handlers call it directly with a synthetic KeyEventArgs (F1
    ''' for the help link, Escape for the cancel buttons), so each shortcut's behaviour lives in one
    ''' place.
    ''' </summary>
    Private Sub NuevoParte_form_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' The handler is detached while it runs and reattached at the end. Key-up events processed
        ' meanwhile, such as during the message pumping in the save path, do not re-enter it.
        RemoveHandler Me.KeyUp, AddressOf Me.NuevoParte_form_KeyUp

        If e.KeyCode = Keys.F12 Then
            ' F12 saves through the same path as the save button.
            guardar_Click(guardar, New System.EventArgs())
        ElseIf e.KeyCode = Keys.Enter Then
            ' With an autocomplete list open, focus goes back to its text box first, so the Tab
            ' sent below moves on from the field rather than from the list.
            If lista_autocomplete.Visible = True Then
                empleados.Select()
            End If

            If lista_responsables.Visible = True Then
                responsable.Select()
            End If

            If lista_asuntos.Visible = True Then
                asunto.Select()
            End If


            ' Enter behaves like Tab. The carriage-return character itself is swallowed in the
            ' KeyPress handler.
            SendKeys.Send("{TAB}")

            e.Handled = False

        ElseIf e.KeyCode = Keys.Down Then
            If lista_autocomplete.Visible = True Then
                lista_autocomplete.Select()
            End If

            If lista_responsables.Visible = True Then
                lista_responsables.Select()
            End If

            If lista_asuntos.Visible = True Then
                lista_asuntos.Select()
            End If

        ElseIf e.KeyCode = Keys.Back Then
            ' On the day field, Backspace re-runs the day-change logic instead of editing.
            If dia.Focused = True Then
                dia_ValueChanged(dia, New System.EventArgs())
            ElseIf empleados.Focused = True Then

                ' With the caret at the start of a value longer than one character, Backspace
                ' discards the whole value and makes the box editable again. A single character is
                ' left to normal editing.
                If empleados.Text.Count > 1 And empleados.SelectionStart = 0 Then
                    empleados.Text = ""
                    empleados.ReadOnly = False
                End If
            ElseIf responsable.Focused = True Then
                If responsable.Text.Count > 1 And responsable.SelectionStart = 0 Then
                    responsable.Text = ""
                    responsable.ReadOnly = False
                End If
            ElseIf asunto.Focused = True Then
                If asunto.Text.Count > 1 And asunto.SelectionStart = 0 Then
                    asunto.Text = ""
                    asunto.ReadOnly = False
                End If
            ElseIf centro.Focused = True Then
                If centro.Text.Count > 1 And centro.SelectionStart = 0 Then
                    centro.Text = ""
                    centro.ReadOnly = False
                End If
            End If

        ElseIf e.KeyCode = Keys.Escape Then
            ' Hiding the lists and clearing the boxes can move focus out of subasunto. Detaching
            ' its Leave handler for the reset keeps that logic from running on half-cleared
            ' fields.
            RemoveHandler subasunto.Leave, AddressOf Me.subasunto_Leave

            lista_autocomplete.Hide()
            lista_responsables.Hide()
            empleados.Text = ""
            responsable.Text = ""
            lista_asuntos.Hide()
            lista_subasuntos.Hide()
            asunto.Text = ""

            AddHandler subasunto.Leave, AddressOf Me.subasunto_Leave

        ElseIf e.KeyCode = Keys.F1 Then
            ' The help page depends on the visible tab: 2 for the first tab, 3 for any other.
            If TabPicaje.SelectedIndex = 0 Then
                indiceAyuda = 2
            Else
                indiceAyuda = 3
            End If
            ' The thread only queues the window onto the form's thread via lanzarAyuda, so the key
            ' handler returns at once.
            t = New Threading.Thread(AddressOf lanzarAyuda)
            t.SetApartmentState(Threading.ApartmentState.STA)
            t.Start()
        ElseIf e.KeyCode = Keys.F2 Then
            ' F2 to F7 toggle whether a field is enabled. limpiarCampos clears only enabled
            ' fields, so a disabled field keeps its value for the next entry. Re-enabling also
            ' focuses the field.
            If dia.Enabled = True Then
                dia.Enabled = False
            Else
                dia.Enabled = True
                dia.Select()
            End If
        ElseIf e.KeyCode = Keys.F3 Then
            If mes.Enabled = True Then
                mes.Enabled = False
            Else
                mes.Enabled = True
                mes.Select()
            End If
        ElseIf e.KeyCode = Keys.F4 Then
            If ano.Enabled = True Then
                ano.Enabled = False
            Else
                ano.Enabled = True
                ano.Select()
            End If
        ElseIf e.KeyCode = Keys.F5 Then
            If responsable.Enabled = True Then
                responsable.Enabled = False
            Else
                responsable.Enabled = True
                responsable.Select()

            End If
        ElseIf e.KeyCode = Keys.F6 Then
            If empleados.Enabled = True Then
                empleados.Enabled = False
            Else
                empleados.Enabled = True
                empleados.Select()
            End If
        ElseIf e.KeyCode = Keys.F7 Then
            ' asunto and subasunto are locked together. On unlocking, subasunto is enabled only
            ' when a subject is already chosen, because it depends on it.
            If asunto.Enabled = True Then
                asunto.Enabled = False
                subasunto.Enabled = False
            Else
                asunto.Enabled = True
                If asunto.Text <> "" Then
                    subasunto.Enabled = True
                End If
                asunto.Select()
            End If
        ElseIf e.KeyCode = Keys.Tab Then
            'Autocompletar listados
            If lista_autocomplete.Visible = True Then
                ' Tab accepts the first item of any open list. The list is hidden, index 0 is
                ' selected, and that list's click handler runs as if the item had been clicked.
                lista_autocomplete.Hide()
                lista_autocomplete.SelectedIndex = 0
                Call lista_autocomplete_Click(lista_autocomplete, New System.EventArgs())
            End If
            If lista_responsables.Visible = True Then
                lista_responsables.Hide()
                lista_responsables.SelectedIndex = 0
                Call lista_responsables_Click(lista_responsables, New System.EventArgs())
            End If
            If lista_asuntos.Visible = True Then
                lista_asuntos.Hide()
                lista_asuntos.SelectedIndex = 0
                Call lista_asuntos_Click(lista_asuntos, New System.EventArgs())
            End If
            If lista_subasuntos.Visible = True Then
                lista_subasuntos.Hide()
                lista_subasuntos.SelectedIndex = 0
                Call lista_subasuntos_Click(lista_subasuntos, New System.EventArgs())
            End If

        Else
            ' Typing any other key while part of a completed value (over one character) is
            ' selected clears the value and makes it editable, so the user starts a fresh search.
            ' Shift alone is ignored so selecting text with Shift does not wipe it.
            If empleados.Focused = True And empleados.Text.Count > 1 And empleados.SelectionLength > 0 And e.KeyCode <> Keys.Tab And e.KeyCode <> Keys.ShiftKey Then
                empleados.Text = ""
                empleados.ReadOnly = False
            ElseIf responsable.Focused = True And responsable.Text.Count > 1 And responsable.SelectionLength > 0 And e.KeyCode <> Keys.Tab And e.KeyCode <> Keys.ShiftKey Then
                responsable.Text = ""
                responsable.ReadOnly = False
            ElseIf asunto.Focused = True And asunto.Text.Count > 1 And asunto.SelectionLength > 0 And e.KeyCode <> Keys.Tab And e.KeyCode <> Keys.ShiftKey Then
                asunto.Text = ""
                asunto.ReadOnly = False
            ElseIf centro.Focused = True And centro.Text.Count > 1 And centro.SelectionLength > 0 And e.KeyCode <> Keys.Tab And e.KeyCode <> Keys.ShiftKey Then
                centro.Text = ""
                centro.ReadOnly = False
            End If

        End If

        ' Reattached only after every branch has finished.
        AddHandler Me.KeyUp, AddressOf Me.NuevoParte_form_KeyUp

    End Sub

    ''' <summary>
    ''' indiceAyuda is read when the queued delegate runs, after KeyUp has set it.
    ''' </summary>
    Private Sub lanzarAyuda()
        ' Con Mono las ventanas solo funcionan en el hilo de las demás, así que la ayuda se abre
        ' desde el hilo de esta ventana, sin bloquearla.
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Dim ventana As New VentanaAyuda()
                                             ventana.indice = indiceAyuda
                                             ventana.Show()
                                         End Sub))
    End Sub

    Private Sub ayuda_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ayuda.LinkClicked
        NuevoParte_form_KeyUp(sender, New KeyEventArgs(Keys.F1))
    End Sub

    Private Sub cancelar_Click(sender As Object, e As EventArgs) Handles cancelar.Click, cancel_mult.Click
        NuevoParte_form_KeyUp(sender, New KeyEventArgs(Keys.Escape))
    End Sub

    Private Sub NuevoParte_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Suppresses the Enter character so only the KeyUp path acts on Enter.
        If e.KeyChar = ControlChars.Cr Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Saves one entry for every employee and date pair. With segundoPlano set, no control is
    ''' touched: no progress, focus change or form reset, only the database writes and the worker
    ''' restart.
    ''' </summary>
    Public Sub guardarPicaje(empleadosApicar As List(Of String), fechasApicar As List(Of String), horas As Hashtable, asuntoS As String, pendiente As Integer, empleados_ids As Hashtable, asuntos_ids As Hashtable, auth As String, segundoPlano As Boolean, responsableSelect As String, codParteSelect As String)
        ' Nothing is written unless validation passes.
        Dim camposCorrectos As Boolean = comprobarCampos(multiple, empleadosApicar, fechasApicar, horas, asuntoS, segundoPlano, responsableSelect)

        If camposCorrectos = True Then
            ' The subject key maps to a record holding the subasunto id shared by every entry in
            ' this save.
            Dim id_subasunto As Object = asuntos_ids.Item(asuntoS).Item("id_subasunto")
            Dim inicio As Integer = 0


            ' Each pair goes to insertarBBDD in its own transaction. Pairs saved before one that
            ' throws stay committed, and the rest are not attempted.
            For Each emple As String In empleadosApicar
                Dim fechaAnterior As String = ""
                If segundoPlano = False Then
                    ' Progress counts employees, not pairs, so the maximum is the employee count.
                    ProgressBar.Maximum = empleadosApicar.Count
                    ProgressBar2.Maximum = empleadosApicar.Count
                End If

                For Each fechaU As String In fechasApicar
                    fechaAnterior = fechaU
                    insertarBBDD(emple, id_subasunto, fechaU, notas.Text, pendiente, horas, empleados_ids, auth, responsableSelect, codParteSelect)
                Next

                If segundoPlano = False Then
                    inicio = inicio + 1
                    ProgressBar.Value = inicio
                    ProgressBar2.Value = inicio
                    ' Example: with 4 employees, after the third one the value is 3, giving 3 *
                    ' 100 / 4 = 75 %. With 3 employees, after the first it is 33.33..., which CLng
                    ' rounds to 33 %.
                    porcentaje.Text = CLng(ProgressBar.Value * 100 / ProgressBar.Maximum) & " %"
                    porcentaje2.Text = CLng(ProgressBar.Value * 100 / ProgressBar.Maximum) & " %"
                    Application.DoEvents()
                End If
            Next

            ' Focus returns to the first still-enabled field among day and employee, otherwise the
            ' subject.
            If segundoPlano = False Then
                If dia.Enabled = False Then
                    If empleados.Enabled = False Then
                        asunto.Select()
                    Else
                        empleados.Select()

                    End If
                Else
                    dia.Select()
                End If

                limpiarCampos()
            End If

            ' RunWorkerAsync throws on a busy BackgroundWorker. A running refresh is cancelled and
            ' messages are pumped until it stops, then the refresh is started so it reflects the
            ' new entries.
            If ultimo_picaje_worker.IsBusy = True Then
                ultimo_picaje_worker.CancelAsync()

                While ultimo_picaje_worker.IsBusy = True
                    Application.DoEvents()
                End While

                ultimo_picaje_worker.RunWorkerAsync()
            Else
                ultimo_picaje_worker.RunWorkerAsync()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Writes one entry in one transaction: finds or creates the responsible person's report for
    ''' the date, inserts the entry, then one breakdown row per hour type. codParteSelect arrives by
    ''' value, so a report found or created here is not passed back to the caller.
    ''' </summary>
    Private Sub insertarBBDD(ByVal emple As String, ByVal id_subasunto As String, ByVal f As String, notas As String, pendiente As Integer, horas As Hashtable, empleados_ids As Hashtable, auth As String, responsableSelect As String, codParteSelect As String)
        Dim id_historico_contrato As String = ""
        Dim id_empleado As String = ""

        ' An employee with no contract history is stored by employee code. Otherwise the contract
        ' history id is stored and the employee column is left NULL. Exactly one of the two is
        ' set.
        If empleados_ids.Item(emple).Item("id_historico_contrato") = Nothing Then
            id_historico_contrato = "null"
            id_empleado = empleados_ids.Item(emple).Item("cod_empleado")

            ' Entries stored without a contract are always marked pending review, whatever the
            ' caller passed.
            pendiente = 1
        Else

            id_historico_contrato = empleados_ids.Item(emple).Item("id_historico_contrato")
            id_empleado = "null"

        End If

        Dim id_historico_picaje As String = ""

        Dim BBDD = New BBDD

        If Not BBDD.isOpen Then BBDD.abrirConexion()

        ' All writes below share this transaction. Nothing becomes visible unless every step
        ' succeeds.
        BBDD.myTrans = BBDD.conexion.BeginTransaction

        Try
            Dim query As String

            Dim id_parte As Integer = 0

            ' -1 means no report lookup was done for this responsible person and date, while 0
            ' means it was done and found nothing.
            If codParteSelect = -1 Then
                'no se ha buscado ya un código para el responsableSelect en esta fecha
                Dim consulta As String = "SELECT DISTINCT CONCAT(ph.id_parte_hora) AS id_parte_hora FROM partes_horas AS ph WHERE ph.id_empleado_parte = @responsable AND ph.fh_parte_hora = @fecha"

                codParteSelect = 0

                Using cmd As New MySqlCommand(consulta, BBDD.conexion, BBDD.myTrans)
                    cmd.Parameters.AddWithValue("@responsable", responsableSelect)
                    cmd.Parameters.AddWithValue("@fecha", f)
                    Using r = cmd.ExecuteReader()
                        While r.Read
                            ' With several matching reports, the last row read wins. With none,
                            ' the value stays 0.
                            codParteSelect = r.Item("id_parte_hora")
                        End While
                        r.Close()
                    End Using
                End Using
            End If


            If codParteSelect = 0 Then
                'sí se ha buscado ya un código para el responsable en esta fecha pero no se ha encontrado ninguno
                query = "INSERT INTO partes_horas (fh_parte_hora, id_empleado_parte) VALUES (@fecha, @responsable);"
                ' Creates the report for the responsible person on this date, then takes its new
                ' id from the table.
                Using cmd As New MySqlCommand(query, BBDD.conexion, BBDD.myTrans)
                    cmd.Parameters.AddWithValue("@fecha", f)
                    cmd.Parameters.AddWithValue("@responsable", responsableSelect)
                    cmd.ExecuteNonQuery()
                End Using

                'sacamos el id del parte creado
                id_parte = BBDD.ultimo_id("partes_horas")
            Else
                id_parte = codParteSelect
            End If

            ' The "null" markers and an empty subasunto become DBNull so the columns get SQL NULL.
            ' For example, an id_subasunto of "" is stored as NULL.
            Dim valorContrato As Object = If(id_historico_contrato = "null", CObj(DBNull.Value), id_historico_contrato)
            Dim valorEmpleado As Object = If(id_empleado = "null", CObj(DBNull.Value), id_empleado)
            Dim valorSubasunto As Object = If(id_subasunto = "", CObj(DBNull.Value), id_subasunto)

            ' Each entry is saved with revision 1, the server's current time and a fixed origin
            ' value, linked to the report found or created above.
            query = "INSERT INTO historico_picajes (id_historico_contrato, id_empleado, revision, id_subasunto, f_picaje, observaciones, id_empleado_creacion, fh_creacion_picaje, is_pdte_revisar, origen_picaje, id_parte_hora) VALUES (@contrato, @empleado, 1, @subasunto, @fecha, @notas, @auth, NOW(), @pendiente, 'Nobita', @parte);"
            Using cmd As New MySqlCommand(query, BBDD.conexion, BBDD.myTrans)
                cmd.Parameters.AddWithValue("@contrato", valorContrato)
                cmd.Parameters.AddWithValue("@empleado", valorEmpleado)
                cmd.Parameters.AddWithValue("@subasunto", valorSubasunto)
                cmd.Parameters.AddWithValue("@fecha", f)
                cmd.Parameters.AddWithValue("@notas", If(notas, ""))
                cmd.Parameters.AddWithValue("@auth", auth)
                cmd.Parameters.AddWithValue("@pendiente", pendiente)
                cmd.Parameters.AddWithValue("@parte", id_parte)
                cmd.ExecuteNonQuery()
            End Using

            ' Finds the id of the row just inserted by matching its own values and taking the
            ' highest id. The NULL-safe operator <=> lets NULL contract, employee or subasunto
            ' values match, which plain = would not.
            Dim consultaUlt As String = "SELECT MAX(s.id_hist_picaje) AS ult FROM historico_picajes AS s WHERE s.id_historico_contrato <=> @contrato AND s.id_empleado <=> @empleado AND s.id_subasunto <=> @subasunto AND s.f_picaje = @fecha AND s.id_empleado_creacion = @auth AND s.id_parte_hora = @parte"

            Using cmd As New MySqlCommand(consultaUlt, BBDD.conexion, BBDD.myTrans)
                cmd.Parameters.AddWithValue("@contrato", valorContrato)
                cmd.Parameters.AddWithValue("@empleado", valorEmpleado)
                cmd.Parameters.AddWithValue("@subasunto", valorSubasunto)
                cmd.Parameters.AddWithValue("@fecha", f)
                cmd.Parameters.AddWithValue("@auth", auth)
                cmd.Parameters.AddWithValue("@parte", id_parte)
                Using consulta1 = cmd.ExecuteReader()
                    While consulta1.Read
                        ' Appending "" turns a DBNull result into an empty string.
                        id_historico_picaje = consulta1.Item("ult") & ""
                    End While

                    consulta1.Close()
                End Using
            End Using

            Dim query2 As String = "INSERT INTO desglose_picaje (id_historico_picaje, id_tipo_hora, horas) VALUES (@picaje, @tipo, @horas);"


            ' Each key of horas is an hour-type id and its "valor" item the hours. Every entry in
            ' the table gives one breakdown row for this entry.
            For Each dictEntry As DictionaryEntry In horas
                Using cmd As New MySqlCommand(query2, BBDD.conexion, BBDD.myTrans)
                    cmd.Parameters.AddWithValue("@picaje", id_historico_picaje)
                    cmd.Parameters.AddWithValue("@tipo", dictEntry.Key)
                    cmd.Parameters.AddWithValue("@horas", dictEntry.Value.Item("valor"))
                    cmd.ExecuteNonQuery()
                End Using
            Next

            ' The report, the entry and its breakdown are committed together.
            BBDD.myTrans.Commit()

            BBDD.cerrarConexion()


        Catch ex As Exception
            ' Rolling back also undoes a report created above, so a failed entry leaves no empty
            ' report behind. The exception goes on to the caller, which stops there and reports it.
            BBDD.myTrans.Rollback()
            BBDD.cerrarConexion()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Resets the form after a save. Fields locked with F2 to F7 keep their values, and for locked
    ''' employee and responsible fields the dependent data is reloaded.
    ''' </summary>
    Private Sub limpiarCampos()
        For Each dictEntry As DictionaryEntry In camposHoras
            dictEntry.Value.Item("campo").Text = ""
        Next

        ProgressBar.Value = ProgressBar.Maximum
        ProgressBar2.Value = ProgressBar2.Maximum

        ProgressBar.Value = 0
        ProgressBar2.Value = 0

        porcentaje.Text = "0 %"
        porcentaje2.Text = "0 %"

        ' A locked employee is kept, and its details are reloaded through eleccion_empleado_worker
        ' using the employee code looked up from the displayed name.
        If empleados.Enabled = True Then
            empleados.Text = ""
            cc.Text = ""
            d_i.Text = ""
            retribucion.Text = ""
            baja.Text = ""
            empleados.BackColor = Color.Empty
        Else
            If empleados.Text <> "" Then
                If eleccion_empleado_worker.IsBusy = True Then
                    eleccion_empleado_worker.CancelAsync()

                    While eleccion_empleado_worker.IsBusy = True
                        Application.DoEvents()
                    End While

                    ' The worker is cancelled and waited for before restarting, since a busy
                    ' BackgroundWorker rejects RunWorkerAsync.
                    eleccion_empleado_worker.RunWorkerAsync(empleados_ids.Item(empleados.Text).Item("cod_empleado"))
                Else
                    eleccion_empleado_worker.RunWorkerAsync(empleados_ids.Item(empleados.Text).Item("cod_empleado"))
                End If
            End If
        End If

        If responsable.Enabled = True Then
            responsable.Text = ""
            responsable.BackColor = Color.White
        Else

            ' For a locked responsible person the report lookup is marked as not done (-1) and
            ' partes_worker reloads the reports.
            If responsable.Text <> "" Then
                'se reinicia el código del parte seleccionado
                cod_parteSelect = -1

                If partes_worker.IsBusy = True Then

                    partes_worker.CancelAsync()

                    While partes_worker.IsBusy = True
                        Application.DoEvents()
                    End While

                    partes_worker.RunWorkerAsync()
                Else

                    partes_worker.RunWorkerAsync()
                End If
            End If
        End If

        ' With no responsible person, the report selection is cleared and disabled.
        If responsable.Text = "" Then
            responsableSelect = ""
            cod_parteSelect = -1
            cod_parte.DataSource = Nothing
            grid_partes.DataSource = Nothing
            cod_parte.Enabled = False

        End If

        If dia.Enabled = True Then
            dia.BackColor = Color.Empty
        End If

        ' subasunto is cleared together with asunto, matching how F7 locks them as a pair.
        If asunto.Enabled = True Then
            asunto.Text = ""
            subasunto.Text = ""
            asunto.BackColor = Color.White
            subasunto.BackColor = Color.White
        End If

        notas.Text = ""

        listado_fechas.Items.Clear()
        listado_empleados.Items.Clear()
        emple_select.Items.Clear()

        total_empleados.Text = ""
        total_fechas.Text = ""

        TabPicaje.SelectedTab = TabPage_datos

        pendiente_rev.Checked = False

        empleados.ReadOnly = False

        For Each dictEntry As DictionaryEntry In camposHoras
            dictEntry.Value.Item("campo").BackColor = Color.Empty
        Next

        ' festivo_worker is restarted the same cancel-wait-start way.
        If festivo_worker.IsBusy = True Then
            festivo_worker.CancelAsync()

            While festivo_worker.IsBusy = True
                Application.DoEvents()
            End While

            festivo_worker.RunWorkerAsync()
        Else
            festivo_worker.RunWorkerAsync()
        End If

        ' Bolded dates are cleared before cargarCalendarioFechasNacionales marks the calendar
        ' again, so stale marks do not remain.
        calendario.BoldedDates.Clear()

        cargarCalendarioFechasNacionales()

        alertaActiva = False

        estado_asunto.Text = ""

        ' Resets emplPick to its "-1" value, alongside the alert flag and subject status above.
        emplPick = "-1"
    End Sub


End Class
