Imports MySqlConnector
Imports System.DirectoryServices.AccountManagement
Imports System.ComponentModel

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    Private Sub asunto_TextChanged(sender As Object, e As EventArgs) Handles asunto.TextChanged
        ' Any edit of the subject invalidates the chosen sub-subject.
        subasunto.Text = ""
        ' The sub-subject list is emptied as well as hidden, so a sub-subject left over from the
        ' previous subject cannot be picked.
        lista_subasuntos.Items.Clear()
        lista_subasuntos.Hide()

        ' With one character or fewer, no filtering is done and the dependent fields are cleared
        ' instead.
        If sender.Text.ToString.Count > 1 Then

            ' Splitting on single spaces keeps empty words for repeated spaces. For example, "obra
            ' 12" gives "obra", "" and "12", and the empty one is skipped below.
            Dim filtros_array() = asunto.Text.ToLower.Split(" ")


            lista_asuntos.Items.Clear()

            ' Starts from a copy of every loaded subject, and each typed word then narrows this
            ' array. For example, with "abc1", "abc2" and "xyz1", typing "abc 1" leaves only
            ' "abc1".
            Dim asuntos_filtrados = todosAsuntos.ToArray

            For Each item_filtro In filtros_array
                If item_filtro <> "" Then
                    ' Filters are combined, so a subject must contain every typed word,
                    ' case-insensitively. Empty words from repeated spaces are skipped.
                    asuntos_filtrados = asuntos_filtrados.Where(Function(s) s.ToLower.Contains(item_filtro)).ToArray
                End If
            Next

            ' A single match is chosen automatically through the list click handler, and the field
            ' becomes read-only.
            If asuntos_filtrados.Count = 1 Then
                lista_asuntos.Items.AddRange(asuntos_filtrados)
                ' The only item is selected before lista_asuntos_Click is called, so that handler
                ' runs with a selection in place, as if the user had clicked it.
                lista_asuntos.SetSelected(0, True)
                lista_asuntos_Click(sender, e)
                lista_asuntos.Hide()
                ' Read-only stops further typing from filtering again, and
                ' limpiarCamposAsuntosRelacionados sets it back to False. The white background
                ' keeps the box from turning grey, as a read-only TextBox does by default.
                asunto.ReadOnly = True
                asunto.BackColor = Color.White
            Else
                If asuntos_filtrados.Count = 0 Then
                    ' Zero matches: the last typed character is dropped, which raises TextChanged
                    ' again with the shorter text, and the caret is moved back to the end.
                    asunto.Text = asunto.Text.Remove(asunto.Text.Length - 1)
                    asunto.Select(asunto.Text.Length, 0)
                Else
                    ' Two or more matches are offered in the dropdown. It is brought to the front
                    ' so it draws over neighbouring controls.
                    lista_asuntos.Items.AddRange(asuntos_filtrados)
                    lista_asuntos.Show()
                    lista_asuntos.BringToFront()
                End If
            End If

            ' Leaves room for one extra row. For example, 3 items at 15 px each give 60 px.
            lista_asuntos.Height = lista_asuntos.ItemHeight * (lista_asuntos.Items.Count + 1)
        Else
            ' Reached when the text has one character or none, for example after the box is
            ' cleared, so the subject and everything derived from it are reset.
            limpiarCamposAsuntosRelacionados()


        End If

    End Sub

    'VACIA LOS CAMPOS QUE DEPENDEN DEL ASUNTO ELEGIDO
    Private Sub limpiarCamposAsuntosRelacionados()
        ' An empty AsuntoSel makes the rename, delegation and employee-load buttons refuse to act
        ' until a subject is chosen again.
        AsuntoSel = ""
        asunto.ReadOnly = False
        lista_asuntos.Items.Clear()
        lista_asuntos.Hide()
        ' The sub-subject box stays disabled until a subject is selected.
        subasunto.Enabled = False
        estado_asunto.Text = ""
        nombre_asunto.Text = "-"
        responsable_asunto.Text = "-"
        tlf_responsable.Text = "-"
        email_responsable.Text = "-"
        tipo_asunto_label.Text = "-"
        ' An empty array of hour types is left, not Nothing.
        tipos_horas_asunto = {}
    End Sub

    ''' <summary>
    ''' Opens NuevoSubasunto_form modally for the subject in the box, passing the user, the company,
    ''' the subject text and the parent subject id.
    ''' </summary>
    Private Sub new_subasunto_Click(sender As Object, e As EventArgs) Handles new_subasunto.Click
        If asunto.Text <> "" And asunto.Text <> Nothing Then
            Dim nuevoSubasunto = New NuevoSubasunto_form
            nuevoSubasunto._auth_id = _auth_id
            nuevoSubasunto._id_empresa = _id_empresa
            nuevoSubasunto._asuntoSel = asunto.Text

            ' The parent id comes from the entry stored under the exact subject text.
            nuevoSubasunto._id_padre = asuntos_ids(asunto.Text).Item("id_asunto_padre")

            ' The handler is attached before ShowDialog, so the child's result is copied back into
            ' this form when it closes.
            AddHandler nuevoSubasunto.FormClosed, AddressOf ChildFormClosed
            ' ChildFormClosed runs when the dialog closes, before ShowDialog returns.
            nuevoSubasunto.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' once its result has been read.
            nuevoSubasunto.Dispose()
            asunto.Select()
        Else
            MsgBox("No has seleccionado el asunto", vbExclamation)
            Exit Sub
        End If
    End Sub




    ''' <summary>
    ''' The sender is the closed NuevoSubasunto_form, and its members are reached by late binding,
    ''' so _creado and _datos_creado are resolved at run time.
    ''' </summary>
    Private Sub ChildFormClosed(sender As Object, e As EventArgs)
        ' New entries are keyed as "subject-subsubject"; nothing is added when the dialog is closed
        ' without creating one.
        If Not IsNothing(sender._creado) Then
            ' For example, subject "A100" with a created sub-subject "3" adds "A100-3" to both the
            ' list and the id table, which matches how AsuntoSel is keyed.
            todosAsuntos.Add(asunto.Text + "-" & sender._creado)
            asuntos_ids.Add(asunto.Text + "-" & sender._creado, sender._datos_creado)

            lista_asuntos.Items.Clear()
            lista_asuntos.Items.AddRange(todosAsuntos.ToArray)

            subasunto.Text = sender._creado
            lista_subasuntos.Items.Add(sender._creado)
            AsuntoSel = asunto.Text + "-" & sender._creado
        Else
            ' Falls back to sub-subject "0", the base one that nuevo_asunto_Click inserts with
            ' every subject, and sets AsuntoSel to the bare subject text.
            subasunto.Text = "0"
            AsuntoSel = asunto.Text
        End If

        lista_subasuntos.Hide()
        ' Resets the child's result after it has been copied here.
        sender._creado = ""
        sender._datos_creado = New Hashtable
    End Sub

    ''' <summary>
    ''' Does the same bookkeeping for a newly created top-level subject, keyed by its own name
    ''' instead of a subject-subsubject pair.
    ''' </summary>
    Private Sub ChildFormClosedAsunto(sender As Object, e As EventArgs)
        If Not IsNothing(sender._creado) Then
            todosAsuntos.Add(sender._creado)
            asuntos_ids.Add(sender._creado, sender._datos_creado)

            lista_asuntos.Items.Clear()
            lista_asuntos.Items.AddRange(todosAsuntos.ToArray)
            sender._creado = ""
            sender._datos_creado = New Hashtable
        End If
    End Sub

    'ASUNTO NUEVO CON SU SUBASUNTO BASE, EN UNA DE LAS DELEGACIONES QUE PUEDEN CREAR ASUNTOS
    Private Sub nuevo_asunto_Click(sender As Object, e As EventArgs) Handles nuevo_asunto.Click
        ' InputBox returns an empty string when cancelled, so the trim and the check below exit
        ' both on Cancel and on blank input.
        Dim codigo As String = InputBox("Código del nuevo asunto:", "Nuevo asunto").Trim
        If codigo = "" Then Exit Sub
        ' elegirDelegacion returns an empty string when the user cancels or picks nothing.
        Dim id_delegacion As String = elegirDelegacion("Delegación del asunto " & codigo & ":")
        If id_delegacion = "" Then Exit Sub
        Try
            Dim bd As New BBDD
            If Not bd.isOpen Then bd.abrirConexion()
            ' Both inserts run as one command on the same connection, in this order.
            ' LAST_INSERT_ID() returns the id just generated by the first insert, so the base
            ' sub-subject 0 is attached to the new subject. The subject starts with hour entry
            ' allowed.
            Using cmd As New MySqlCommand("INSERT INTO asuntos (asunto, estado_asunto_libro, is_permitido_picar_horas, id_delegacion_libro_asuntos) VALUES (@asunto, 'Picaje de Horas', 1, @id_delegacion);
                                           INSERT INTO subasuntos (id_asunto, subasunto) VALUES (LAST_INSERT_ID(), 0);", bd.conexion)
                cmd.Parameters.AddWithValue("@asunto", codigo)
                cmd.Parameters.AddWithValue("@id_delegacion", id_delegacion)
                cmd.ExecuteNonQuery()
            End Using
            bd.cerrarConexion()
            tool.log(_auth_id, "", "Info", "Creado asunto " & codigo, "", True)
            ' The subject lists are reloaded before the code is put in the box, so the filter in
            ' asunto_TextChanged can find the new subject.
            todosAsuntos = asunt.getAsuntos(buscarAsuntosCerrados)
            asuntos_ids = asunt.getIds()
            MsgBox("Creado asunto " & codigo & " correctamente", MsgBoxStyle.Information)
            ' Raises asunto_TextChanged. If no other subject contains the code, the new one is
            ' selected automatically.
            asunto.Text = codigo
        Catch ex As MySqlException
            ' err.getError returns the text shown in the message box, and the MySQL error number
            ' is passed along with the message.
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Nuevo Asunto", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Nuevo Asunto", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    'NUMERO DE LA DELEGACION ELEGIDA, VACIO SI SE CANCELA
    Private Function elegirDelegacion(pregunta As String) As String
        Using ventana As New ElegirDelegacion_form With {._pregunta = pregunta, ._delegaciones = todosDelegaciones}
            ' Both an OK result and a selected item are required.
            If ventana.ShowDialog(Me) = DialogResult.OK And ventana.delegacion.SelectedIndex >= 0 Then
                Dim texto As String = ventana.delegacion.SelectedItem
                ' Takes the text between the first character and the first ")". For example, "(12)
                ' Norte" has ")" at index 3, so Substring(1, 2) returns "12".
                Return texto.Substring(1, texto.IndexOf(")") - 1)
            End If
        End Using
        ' Cancel, or OK without a selection, ends here.
        Return ""
    End Function

    'NOMBRE DEL SUBASUNTO ELEGIDO
    Private Sub bt_renombrar_subasunto_Click(sender As Object, e As EventArgs) Handles bt_renombrar_subasunto.Click
        If AsuntoSel = "" Then
            MsgBox("No has seleccionado el asunto", vbExclamation)
            Exit Sub
        End If
        ' The prompt is prefilled with the current name from nombre_asunto. Cancel yields an empty
        ' string and ends the method below.
        Dim nombre As String = InputBox("Nuevo nombre del subasunto " & AsuntoSel & ":", "Renombrar subasunto", nombre_asunto.Text).Trim
        If nombre = "" Then Exit Sub
        Try
            Dim bd As New BBDD
            If Not bd.isOpen Then bd.abrirConexion()
            Using cmd As New MySqlCommand("UPDATE subasuntos SET nombre_subasunto = @nombre WHERE id_subasunto = @id_subasunto", bd.conexion)
                cmd.Parameters.AddWithValue("@nombre", nombre)
                ' The row is found through the id stored under AsuntoSel, the combined subject and
                ' sub-subject key.
                cmd.Parameters.AddWithValue("@id_subasunto", asuntos_ids(AsuntoSel)("id_subasunto"))
                cmd.ExecuteNonQuery()
            End Using
            bd.cerrarConexion()
            ' The label is updated only after the UPDATE ran without throwing.
            nombre_asunto.Text = nombre
            tool.log(_auth_id, "", "Info", "Renombrado subasunto " & AsuntoSel & " a " & nombre, "", True)
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Renombrar Subasunto", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Renombrar Subasunto", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    'AUTORIZA A UNA DELEGACION PROXIMA A PICAR EN EL SUBASUNTO ELEGIDO (subasuntos.id_delegacion, QUE LEE Asuntos.getAsuntos)
    Private Sub bt_asignar_delegacion_Click(sender As Object, e As EventArgs) Handles bt_asignar_delegacion.Click
        If AsuntoSel = "" Then
            MsgBox("No has seleccionado el asunto", vbExclamation)
            Exit Sub
        End If
        Dim id_delegacion As String = elegirDelegacion("Delegación que podrá picar en el subasunto " & AsuntoSel & ":")
        If id_delegacion = "" Then Exit Sub
        Try
            Dim bd As New BBDD
            If Not bd.isOpen Then bd.abrirConexion()
            ' Setting the column replaces any delegation assigned before, so a sub-subject holds
            ' one such delegation at a time.
            Using cmd As New MySqlCommand("UPDATE subasuntos SET id_delegacion = @id_delegacion WHERE id_subasunto = @id_subasunto", bd.conexion)
                cmd.Parameters.AddWithValue("@id_delegacion", id_delegacion)
                cmd.Parameters.AddWithValue("@id_subasunto", asuntos_ids(AsuntoSel)("id_subasunto"))
                cmd.ExecuteNonQuery()
            End Using
            bd.cerrarConexion()
            tool.log(_auth_id, "", "Info", "Subasunto " & AsuntoSel & " autorizado a la delegación " & id_delegacion, "", True)
            MsgBox("Subasunto " & AsuntoSel & " autorizado a la delegación " & id_delegacion, MsgBoxStyle.Information)
        Catch ex As MySqlException
            MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Asignar Delegacion", Nothing, Nothing, ex.Number), MsgBoxStyle.Critical)
        Catch ex As Exception
            MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Asignar Delegacion", Nothing, Nothing, 0), MsgBoxStyle.Critical)
        End Try
    End Sub

    'EMPLEADOS CON ALGUNO DE SUS 5 ULTIMOS PICAJES EN EL SUBASUNTO ELEGIDO (O EN CUALQUIER SUBASUNTO DE SU ASUNTO),
    'A LOS SELECCIONADOS DEL PICAJE MULTIPLE
    Private Sub cargar_emple_subasunto_Click(sender As Object, e As EventArgs) Handles cargar_emple_subasunto.Click, cargar_emple_todos_subasuntos.Click
        If AsuntoSel = "" Then
            MsgBox("No has seleccionado el asunto", vbExclamation)
            Exit Sub
        End If
        Dim codigos As New List(Of String)
        Try
            Dim bd As New BBDD
            If Not bd.isOpen Then bd.abrirConexion()
            Using cmd As New MySqlCommand("SELECT DISTINCT u.cod_empleado
                                            FROM (SELECT IFNULL(hc.cod_empleado, h.id_empleado) AS cod_empleado, h.id_subasunto,
                                                    ROW_NUMBER() OVER (PARTITION BY IFNULL(hc.cod_empleado, h.id_empleado) ORDER BY h.f_picaje DESC, h.id_hist_picaje DESC) AS n
                                                FROM historico_picajes AS h
                                                LEFT JOIN historico_contratos AS hc ON hc.id_historico_contrato = h.id_historico_contrato) AS u
                                            INNER JOIN subasuntos AS s ON s.id_subasunto = u.id_subasunto
                                            WHERE u.n <= 5 AND (s.id_subasunto = @id_subasunto OR (@todos = 1 AND s.id_asunto = @id_asunto))", bd.conexion)
                cmd.Parameters.AddWithValue("@id_subasunto", asuntos_ids(AsuntoSel)("id_subasunto"))
                cmd.Parameters.AddWithValue("@id_asunto", asuntos_ids(AsuntoSel)("id_asunto_padre"))
                ' Both buttons share this handler, and the sender tells which one widens the
                ' search to the whole subject.
                cmd.Parameters.AddWithValue("@todos", IIf(sender Is cargar_emple_todos_subasuntos, 1, 0))
                Using r = cmd.ExecuteReader()
                    While r.Read
                        ' Concatenating with "" turns the value into text so it compares with the
                        ' string codes below.
                        codigos.Add(r.Item("cod_empleado") & "")
                    End While
                End Using
            End Using
            bd.cerrarConexion()
        Catch ex As MySqlException
            ' Errors are only logged here. The loop below still runs with whatever codes were
            ' read.
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Cargar Empleados Subasunto", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Cargar Empleados Subasunto", Nothing, Nothing, 0)
        End Try

        For Each emple As String In todosEmpleados
            If codigos.Contains(empleados_ids(emple)("cod_empleado")) And Not emple_select.Items.Contains(emple) Then
                emple_select.Items.Add(emple)
            End If
        Next
        total_empleados.Text = emple_select.Items.Count
        TabPicaje.SelectedTab = TabPage_multiple
    End Sub

    ''' <summary>
    ''' Reloads the subjects with or without closed ones. The new list takes effect at the next edit
    ''' of the subject box.
    ''' </summary>
    Private Sub buscarCerrados_CheckedChanged(sender As Object, e As EventArgs) Handles buscarCerrados.CheckedChanged
        Try
            buscarAsuntosCerrados = buscarCerrados.Checked
            todosAsuntos = asunt.getAsuntos(buscarAsuntosCerrados)
            asuntos_ids = asunt.getIds()
        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Buscar Asuntos Cerrados", Nothing, Nothing, ex.Number)
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Buscar Asuntos Cerrados", Nothing, Nothing, 0)
        End Try
    End Sub

    Private Sub ver_total_Click(sender As Object, e As EventArgs) Handles ver_total.Click
        ' A day without a month is rejected.
        If (dia.Text <> Nothing And mes.Text = Nothing And ano.Text = Nothing) Or (dia.Text <> Nothing And mes.Text = Nothing And ano.Text <> Nothing) Then
            ' Both rejected cases have a day and no month, and the message depends on whether a
            ' year was given. For example, day "5" with year "2024" asks for the month, while day
            ' "5" alone asks for month and year.
            If mes.Text = Nothing And ano.Text <> Nothing Then
                MsgBox("Fecha incorrecta debes poner el mes", vbExclamation)
            Else
                MsgBox("Fecha incorrecta debes poner al menos el mes y el año", vbExclamation)
            End If
            Exit Sub
        End If

        ' The worker is started before frml is shown, because ShowDialog blocks this handler until
        ' frml closes.
        resumen_worker.RunWorkerAsync()

        frml.timer_act = True
        frml.ShowDialog()

    End Sub

    ''' <summary>
    ''' Invoke is synchronous, so this worker thread waits until abrirResumen returns. That includes
    ''' the whole time the summary dialog is open.
    ''' </summary>
    Private Sub resumen_worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles resumen_worker.DoWork
        ' The summary and the windows it opens are made on this window's thread.
        Me.Invoke(New MethodInvoker(AddressOf abrirResumen))
    End Sub

    Private Sub abrirResumen()
        Dim obj = New ResumenMensual_form
        obj.miCnf = Me._miCnf
        obj._id_empresa = Me._id_empresa
        ' Empty date fields are passed as "0". Empty employee, subject and supervisor are passed
        ' as 0.
        If ano.Text = "" Then
            obj._ano = "0"
        Else
            obj._ano = ano.Text
        End If

        If mes.Text = "" Then
            obj._mes = "0"
        Else
            obj._mes = mes.Text
        End If
        If dia.Text = "" Then
            obj._dia = "0"
        Else
            obj._dia = dia.Text
        End If

        If empleados.Text = "" Then
            obj._emple = 0
        Else
            ' The employee is looked up by the full text shown in the box, which is the key of
            ' empleados_ids.
            obj._emple = empleados_ids(empleados.Text).Item("cod_empleado")
        End If

        If asunto.Text <> "" Then
            ' Looks up the subject by AsuntoSel, the combined subject and sub-subject key, not by
            ' the field text.
            obj._asuntoV = asuntos_ids(AsuntoSel).Item("id_subasunto")
        Else
            obj._asuntoV = 0
        End If

        If responsable.Text <> "" Then
            ' The supervisor is resolved through the same employee table.
            obj._responsable = empleados_ids(responsable.Text).Item("cod_empleado")
        Else
            obj._responsable = 0
        End If

        obj._pdte = pendiente_rev.Checked
        obj._auth = _auth_id
        ' The day control itself is passed, not its text.
        obj._diaObj = dia

        obj.ShowDialog()
    End Sub

    ''' <summary>
    ''' One handler serves every hour field and replaces a typed dot with a comma before it reaches
    ''' the box.
    ''' </summary>
    Private Sub h_normales_KeyPress(sender As Object, e As KeyPressEventArgs) Handles h_normales.KeyPress, h_extras.KeyPress, h_permNoRet.KeyPress, h_permRet.KeyPress, h_sindicales.KeyPress, h_faltaInjust.KeyPress, h_altaPrev.KeyPress, h_medico.KeyPress, h_compensado.KeyPress, h_vacaciones.KeyPress, h_incapac.KeyPress, h_noct.KeyPress, h_festivos.KeyPress, h_extras_nocturnas.KeyPress, h_extras_mantenimiento.KeyPress, h_extra_fest_mant.KeyPress, h_extra_noct_mant.KeyPress, h_huelga.KeyPress, h_sanciones.KeyPress
        ' The key character is swapped before the box handles it, so a dot never appears in these
        ' fields.
        If e.KeyChar = "."c Then
            e.KeyChar = ","c
        End If
    End Sub

    Private Sub lock_asunto_Click(sender As Object, e As EventArgs) Handles lock_asunto.Click
        ' The subject field's Enabled state is the lock state, and the sub-subject field follows
        ' it.
        If asunto.Enabled Then
            asunto.Enabled = False
            subasunto.Enabled = False
            ' The closed padlock shows the locked state, and the else branch restores the open
            ' one.
            lock_asunto.Image = My.Resources.candadoCerrado
        Else
            asunto.Enabled = True
            subasunto.Enabled = True
            lock_asunto.Image = My.Resources.candadoAbierto
        End If
    End Sub

End Class
