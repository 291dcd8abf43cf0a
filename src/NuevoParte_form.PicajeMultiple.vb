' Runs the multiple-entry tab of the work-report form. The user finds a work centre by typed
' search, narrows that centre's employees and checks them into a selection list, and toggles
' calendar days into a date list. The counters total_empleados and total_fechas are shared state:
' their TextChanged handlers disable the single-employee and single-date fields while one or more
' items are chosen. A background worker maps each hour type id to its NumericUpDown and group in
' camposHoras. bloquearTiposHoras then enables or blanks those fields by centre, allowed hour
' types and holiday, so the worker must have filled camposHoras first.
Imports MySqlConnector
Imports System.ComponentModel
Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ' Private : Variables

    'Nuevo Modulo Multiemple
    Private Sub bloquearTiposHoras(id_centro_trabajo As String, tipos_horas_asunto() As String, festivo As Integer)
        ' permitido starts as "0", so if the query fails or returns no row the holiday shortcut
        ' below is never taken and the per-type rules apply.
        Dim db As New BBDD
        Dim permitido As String = "0"
        Try
            If Not db.isOpen Then db.abrirConexion()
            ' The centre id is put into the query only when it is non-empty and numeric; any other
            ' value is sent as 0.
            Dim sql As String = "SELECT 
                                        ct.permitir_todas_horas
                                FROM centros_trabajo AS ct 
                                WHERE ct.id_centro_trabajo = " & (IIf(id_centro_trabajo = "" Or id_centro_trabajo = Nothing Or Not IsNumeric(id_centro_trabajo), "0", id_centro_trabajo))
            Dim dr As MySqlDataReader = db.consulta(sql)
            ' If several rows came back the last one would win, since each read overwrites
            ' permitido.
            While dr.Read
                permitido = dr.Item("permitir_todas_horas")
            End While
            dr.Close()
            db.cerrarConexion()
        Catch mysql As MySqlException
            ' Database and other errors are only logged; the method then goes on to apply the
            ' restrictions with permitido still "0".
            err.getError(_auth_id,, "MySqlException", mysql.Message, "Permite Horas",,, mysql.Number)
        Catch ex As Exception
            err.getError(_auth_id,, "Exception", ex.Message, "Permite Horas",,, 0)
        End Try

        Dim enumerator As IDictionaryEnumerator = camposHoras.GetEnumerator()
        Do While enumerator.MoveNext()
            Dim entry = CType(enumerator.Current, DictionaryEntry)
            ' The string permitido is converted to a number and combined with festivo, e.g. "1"
            ' And 1 gives 1, so every field is enabled and none of the type or group rules below
            ' are checked.
            If permitido And festivo Then
                entry.Value("campo").Enabled = True
            Else

                'No se puede realizar si no esta cargado un tipo de hora permitido
                If tipos_horas_asunto.Count > 0 Then
                    If Not tipos_horas_asunto.Contains(entry.Key) Then
                        ' A list holding only one empty string is treated as no restriction, so
                        ' the field stays enabled even though its key is not in the list.
                        If tipos_horas_asunto.Count = 1 And tipos_horas_asunto(0) = "" Then
                            entry.Value("campo").Enabled = True
                        Else
                            entry.Value("campo").Enabled = False
                            ' Values are blanked only when no existing records are being modified;
                            ' when modifying, a filled field is kept until the user confirms
                            ' below.
                            If _idsModificar.Count = 0 Then entry.Value("campo").Text = ""
                        End If
                    Else
                        entry.Value("campo").Enabled = True
                    End If
                    'Si se ejecuta como alerta no se pueden usar los de grupo 1-2-4
                    If _miCnf("A")("id_estado_alerta") <> 1 Then
                        ' On a holiday, groups 1, 2 and 4 are disabled; on an ordinary day, groups
                        ' 5 and 6 are. This can disable a field that the allowed-type check just
                        ' enabled.
                        If festivo Then
                            If entry.Value("id_grupo") = 1 Or entry.Value("id_grupo") = 2 Or entry.Value("id_grupo") = 4 Then
                                entry.Value("campo").Enabled = False
                                If _idsModificar.Count = 0 Then entry.Value("campo").Text = ""
                            End If
                        Else
                            If entry.Value("id_grupo") = 5 Or entry.Value("id_grupo") = 6 Then
                                entry.Value("campo").Enabled = False
                                If _idsModificar.Count = 0 Then entry.Value("campo").Text = ""
                            End If
                        End If
                    End If

                    ' When records are being modified and a disabled field still holds hours, the
                    ' user is asked. Yes empties that field; No puts the subject and date back to
                    ' asunto_old and fecha_old. The loop then continues, so each such field can
                    ' prompt again.
                    If Not entry.Value("campo").Enabled Then
                        If _idsModificar.Count > 0 Then
                            If entry.Value("campo").Text <> "" Then
                                If (MsgBox("Tienes horas cargadas en tipos de horas no permitidas. Si continuas se borraran. ¿Quieres continuar?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                                    entry.Value("campo").Text = ""
                                Else
                                    ' The handler is detached while the old subject is restored so
                                    ' the assignment does not fire asunto_TextChanged again.
                                    RemoveHandler asunto.TextChanged, AddressOf asunto_TextChanged
                                    asunto.Text = asunto_old
                                    AddHandler asunto.TextChanged, AddressOf asunto_TextChanged

                                    ' The date handlers are detached for the same reason, so
                                    ' setting day, month and year one by one does not fire three
                                    ' ValueChanged events.
                                    RemoveHandler dia.ValueChanged, AddressOf dia_ValueChanged
                                    RemoveHandler mes.ValueChanged, AddressOf mes_ValueChanged
                                    RemoveHandler ano.ValueChanged, AddressOf ano_ValueChanged
                                    ' fecha_old is read as year-month-day split on "-": part 0 is
                                    ' the year, part 1 the month, part 2 the day.
                                    dia.Text = fecha_old.Split("-")(2)
                                    mes.Text = fecha_old.Split("-")(1)
                                    ano.Text = fecha_old.Split("-")(0)
                                    AddHandler dia.ValueChanged, AddressOf dia_ValueChanged
                                    AddHandler mes.ValueChanged, AddressOf mes_ValueChanged
                                    AddHandler ano.ValueChanged, AddressOf ano_ValueChanged
                                End If
                            End If
                        End If
                    End If
                Else
                    entry.Value("campo").Enabled = True
                End If
            End If
        Loop


    End Sub
    Private Sub desbloquear_horas_Click(sender As Object, e As EventArgs) Handles desbloquear_horas.Click
        ' This button overrides every restriction set by bloquearTiposHoras, including fields
        ' disabled by group.
        For Each entry As DictionaryEntry In camposHoras
            entry.Value("campo").Enabled = True
        Next
    End Sub

    Private Sub TabPicaje_Selected(sender As Object, e As TabControlEventArgs) Handles TabPicaje.Selected
        ' The calendar, date list and clear button are shown only once the multiple tab is
        ' selected; national dates and the employee list are reloaded each time it is.
        If e.TabPage Is TabPage_multiple Then
            calendario.Show()
            listado_fechas.Show()
            total_fechas.Show()
            limpiar_horas.Show()
            Label25.Show()
            cargarCalendarioFechasNacionales()
            filtrarEmpleadosMult()
        End If
    End Sub

    'BUSCADOR DE CENTROS DEL PICAJE MULTIPLE, COMO EL DE RESPONSABLES
    Private Sub centro_TextChanged(sender As Object, e As EventArgs) Handles centro.TextChanged
        ' Searching starts at two characters. Each space-separated word must appear in the centre
        ' name, case-insensitively, so "ma nor" keeps a name containing both "ma" and "nor".
        If centro.Text.Count > 1 Then
            Dim lista = todosCentros.ToArray
            For Each cv As String In centro.Text.ToLower.Split(" "c)
                If cv <> "" Then
                    lista = lista.Where(Function(s) s.ToLower.Contains(cv)).ToArray
                End If
            Next
            lista_centros.Items.Clear()
            ' A single match is selected at once. No match removes the last typed character;
            ' because the handler is still attached, that change runs the search again with the
            ' shorter text.
            If lista.Count = 1 Then
                lista_centros.Items.AddRange(lista)
                lista_centros.SetSelected(0, True)
                elegirCentro()
            ElseIf lista.Count = 0 Then
                centro.Text = centro.Text.Remove(centro.Text.Length - 1)
                centro.Select(centro.Text.Length, 0)
            Else
                lista_centros.Items.AddRange(lista)
                lista_centros.Show()
                lista_centros.BringToFront()
            End If
        ElseIf centro.Text.Count = 0 Then
            lista_centros.Hide()
            filtrarEmpleadosMult()
        End If
    End Sub

    'EL CENTRO ELEGIDO SE ESCRIBE SIN SU CODIGO, "CENTRO (EMPRESA)", COMO LO LEEN centros_ids Y EL CALENDARIO
    Private Sub elegirCentro()
        If lista_centros.SelectedIndex >= 0 Then
            Dim item As String = lista_centros.SelectedItem.ToString
            RemoveHandler centro.TextChanged, AddressOf centro_TextChanged
            ' Everything up to and including the first space is dropped, e.g. "12 Centro
            ' (Empresa)" becomes "Centro (Empresa)". The handler is detached so this assignment
            ' does not start a new search. The box is then made read-only.
            centro.Text = item.Substring(item.IndexOf(" ") + 1)
            centro.ReadOnly = True
            centro.BackColor = Color.White
            AddHandler centro.TextChanged, AddressOf centro_TextChanged
            lista_centros.Items.Clear()
            lista_centros.Hide()
            filtrarEmpleadosMult()
            cargarCalendarioFechasNacionales()
        End If
    End Sub

    Private Sub lista_centros_Click(sender As Object, e As EventArgs) Handles lista_centros.Click
        elegirCentro()
    End Sub

    Private Sub lista_centros_KeyUp(sender As Object, e As KeyEventArgs) Handles lista_centros.KeyUp
        If e.KeyCode = Keys.Enter Then
            elegirCentro()
        End If
    End Sub

    Private Sub empleado_mult_TextChanged(sender As Object, e As EventArgs) Handles empleado_mult.TextChanged
        filtrarEmpleadosMult()
    End Sub

    'LISTADO DEL PICAJE MULTIPLE: EMPLEADOS DEL CENTRO ELEGIDO QUE CONTIENEN LO ESCRITO, MARCADOS LOS YA SELECCIONADOS
    Private Sub filtrarEmpleadosMult()
        Dim lista = todosEmpleados.ToArray
        ' Employees are narrowed to a centre only when the centre text is exactly a key of
        ' centros_ids; otherwise every employee is listed.
        If centros_ids IsNot Nothing AndAlso centros_ids.ContainsKey(centro.Text) Then
            Dim id_centro As String = centros_ids(centro.Text) & ""
            lista = lista.Where(Function(s) empleados_ids(s)("id_centro_trabajo") = id_centro).ToArray
        End If
        ' Typed words filter the same way as the centre search: every word must appear in the
        ' name.
        For Each cv As String In empleado_mult.Text.ToLower.Split(" "c)
            If cv <> "" Then
                lista = lista.Where(Function(s) s.ToLower.Contains(cv)).ToArray
            End If
        Next
        listado_empleados.Items.Clear()
        For Each s As String In lista
            ' Each item is added checked if it is already in emple_select, so the selection
            ' survives re-filtering.
            listado_empleados.Items.Add(s, emple_select.Items.Contains(s))
        Next
    End Sub

    Private Sub listado_empleados_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles listado_empleados.ItemCheck
        Dim item As String = listado_empleados.Items(e.Index)
        ' ItemCheck is raised before the check state changes, so e.NewValue gives the state being
        ' set, not the current one.
        If e.NewValue = CheckState.Checked Then
            If Not emple_select.Items.Contains(item) Then emple_select.Items.Add(item)
        Else
            emple_select.Items.Remove(item)
        End If
        ' Setting the counter runs total_empleados_TextChanged, which locks or unlocks the
        ' single-employee field.
        total_empleados.Text = emple_select.Items.Count
    End Sub

    'DOBLE CLICK QUITA EL EMPLEADO DE LOS SELECCIONADOS
    Private Sub emple_select_DoubleClick(sender As Object, e As EventArgs) Handles emple_select.DoubleClick
        If emple_select.SelectedIndex >= 0 Then
            Dim item As String = emple_select.SelectedItem
            emple_select.Items.Remove(item)
            If listado_empleados.Items.Contains(item) Then
                ' Unchecking raises ItemCheck, which removes the item again; removing an item that
                ' is no longer in the list leaves it unchanged.
                listado_empleados.SetItemChecked(listado_empleados.Items.IndexOf(item), False)
            End If
            total_empleados.Text = emple_select.Items.Count
        End If
    End Sub

    'DOBLE CLICK QUITA LA FECHA DEL LISTADO Y SU NEGRITA DEL CALENDARIO
    Private Sub listado_fechas_DoubleClick(sender As Object, e As EventArgs) Handles listado_fechas.DoubleClick
        If listado_fechas.SelectedIndex >= 0 Then
            ' Dates are kept in the list as short-date strings and parsed back with the current
            ' culture to find the bolded date.
            calendario.BoldedDates.Remove(DateTime.Parse(listado_fechas.SelectedItem))
            listado_fechas.Items.Remove(listado_fechas.SelectedItem)
            total_fechas.Text = listado_fechas.Items.Count
        End If
    End Sub

    Private Sub limpiar_horas_Click(sender As Object, e As EventArgs) Handles limpiar_horas.Click ' Boton -> Vacia las fechas seleccionadas
        ' The bold marks are removed for every listed date before the list itself is emptied,
        ' because the loop reads the list.
        For Each f As String In listado_fechas.Items
            calendario.BoldedDates.Remove(DateTime.Parse(f))
        Next
        listado_fechas.Items.Clear()
        total_fechas.Text = "0"
    End Sub

    Private Sub limpiar_empleados_Click(sender As Object, e As EventArgs) Handles limpiar_empleados.Click ' Boton -> Vacia los empleados seleccionados
        emple_select.Items.Clear()
        ' Each uncheck raises ItemCheck, whose Remove on the already empty emple_select changes
        ' nothing.
        For i As Integer = 0 To (listado_empleados.Items.Count - 1) Step 1
            listado_empleados.SetItemCheckState(i, CheckState.Unchecked)
        Next
        total_empleados.Text = "0"

    End Sub
    Private Sub calendario_MouseClick(sender As Object, e As MouseEventArgs) Handles calendario.MouseClick

        'INICIO DC-115.v3.10.0
        Dim selectCount As Integer = 0
        'FIN DC-115.v3.10.0

        'Si es click izquierdo
        If e.Button = MouseButtons.Left Then
            ' selectCount is the number of days past the first, so one clicked day gives 0 and the
            ' loop runs once. A three-day range gives 2 and visits days 0 to 2.
            selectCount = (calendario.SelectionEnd - calendario.SelectionStart).TotalDays
            For i As Integer = 0 To selectCount Step 1
                ' Each day in the range is toggled: added and bolded if not listed, otherwise
                ' removed and unbolded.
                If listado_fechas.FindString(calendario.SelectionStart.AddDays(i).ToShortDateString()) = -1 Then
                    calendario.BoldedDates.Add(DateTime.Parse(calendario.SelectionStart.AddDays(i).ToShortDateString()))
                    listado_fechas.Items.Add(calendario.SelectionStart.AddDays(i).ToShortDateString())
                Else
                    calendario.BoldedDates.Remove(DateTime.Parse(calendario.SelectionStart.AddDays(i).ToShortDateString()))
                    listado_fechas.Items.Remove(calendario.SelectionStart.AddDays(i).ToShortDateString())
                End If
            Next
            ' After toggling, the selection is cleared. The count is written to total_fechas,
            ' which runs total_fechas_TextChanged.
            calendario.SelectionRanges.Clear()
            total_fechas.Text = listado_fechas.Items.Count
        End If
    End Sub
    Private Sub total_empleados_TextChanged(sender As Object, e As EventArgs) Handles total_empleados.TextChanged ' Transforma la cantidad de empleados seleccionados en texto

        ' Any count other than "" or "0" means the multiple selection is in use, so the single
        ' employee field is emptied and disabled. Otherwise it is emptied and re-enabled.
        If total_empleados.Text <> "" And total_empleados.Text <> "0" Then
            info_empleados.Text = "(" & total_empleados.Text & " items seleccionados)"
            empleados.Text = ""
            empleados.Enabled = False
            lock_empleado.Visible = False
        Else
            info_empleados.Text = ""
            empleados.Text = ""
            empleados.Enabled = True
            lock_empleado.Visible = True
        End If


    End Sub
    Private Sub total_fechas_TextChanged(sender As Object, e As EventArgs) Handles total_fechas.TextChanged ' Transforma la cantidad de fechas seleccionadas en texto
        'Hay algun dia seleccionado
        If total_fechas.Text <> "" And total_fechas.Text <> "0" Then
            ' With dates selected, the single day, month and year fields are emptied and disabled,
            ' and their lock icons hidden.
            dia.Text = ""
            dia.Enabled = False
            lock_day.Visible = False
            mes.Text = ""
            mes.Enabled = False
            lock_month.Visible = False
            ano.Text = ""
            ano.Enabled = False
            lock_year.Visible = False
            info_fechas.Text = "(" & total_fechas.Text & " items seleccionados)"
        Else
            ' With no dates, the date is reset by inicializarFecha. Only the day field is
            ' re-enabled; month and year stay disabled.
            inicializarFecha()
            dia.Enabled = True
            lock_day.Visible = True
            mes.Enabled = False
            lock_month.Visible = True
            ano.Enabled = False
            lock_year.Visible = True
            info_fechas.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' All exceptions are caught inside DoWork, so the worker finishes without an error for these
    ''' failures; the form is closed here instead.
    ''' </summary>
    Private Sub tipos_horas_worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles tipos_horas_worker.DoWork
        Try
            Dim db As New BBDD
            If Not db.isOpen Then db.abrirConexion()
            Dim sql As String = "SELECT
                                th.id_tipo_hora,
                                th.id_agrupacion_tipo_hora AS id_grupo,
                                th.campo_vista
                             FROM tipos_horas AS th"
            Dim dr As MySqlDataReader = db.consulta(sql)
            While dr.Read
                Dim _aux As New Hashtable
                ' "campo" holds the NumericUpDown named by campo_vista, or Nothing if no control
                ' has that name; such an hour type gets no field.
                _aux.Add("campo", CType(Me.Controls.Find(dr.Item("campo_vista"), True).FirstOrDefault, NumericUpDown))
                _aux.Add("id_grupo", dr.Item("id_grupo"))
                ' Only types whose control exists are added, keyed by id_tipo_hora, each with a
                ' "campo" and an "id_grupo" entry.
                If _aux("campo") IsNot Nothing Then camposHoras.Add(dr.Item("id_tipo_hora"), _aux)
            End While
            dr.Close()
            db.cerrarConexion()
        Catch mysql As MySqlException
            err.getError(_auth_id,, "MySqlException", mysql.Message, "Carga Tipos Horas",,, mysql.Number)
            MsgBox("No se pueden cargar datos", MsgBoxStyle.Critical)
            Me.Close()
        Catch ex As Exception
            err.getError(_auth_id,, "Exception", ex.Message, "Carga Tipos Horas",,, 0)
            MsgBox("No se pueden cargar datos", MsgBoxStyle.Critical)
            Me.Close()
        End Try

    End Sub
    Private Sub tipos_horas_worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles tipos_horas_worker.RunWorkerCompleted
        ' On a normal finish every mapped hour field is emptied.
        If e.Error IsNot Nothing Then
            Return
        Else
            Dim enumerator As IDictionaryEnumerator = camposHoras.GetEnumerator()
            Do While enumerator.MoveNext()
                Dim entry = CType(enumerator.Current, DictionaryEntry)
                entry.Value("campo").Text = ""
            Loop
        End If
    End Sub
    ''' <summary>
    ''' sender is used late-bound, so every control listed must expose ReadOnly.
    ''' </summary>
    Private Sub campo_MouseClick(sender As Object, e As EventArgs) Handles empleados.Click, responsable.Click, asunto.Click, empleado_mult.Click, notas.Enter, notas.MouseClick, h_incapac.MouseClick, dia.MouseClick, mes.MouseClick, ano.MouseClick, h_normales.MouseClick, h_extra_fest_mant.MouseClick, h_extra_noct_mant.MouseClick, h_huelga.MouseClick, h_sanciones.MouseClick, h_extras.MouseClick, h_permNoRet.MouseClick, h_permRet.MouseClick, h_sindicales.MouseClick, h_faltaInjust.MouseClick, h_altaPrev.MouseClick, h_medico.MouseClick, h_compensado.MouseClick, h_vacaciones.MouseClick, h_noct.MouseClick, h_festivos.MouseClick, h_extras_nocturnas.MouseClick, h_extras_mantenimiento.MouseClick
        ' Any click on one of these controls, or entering the notes, makes it editable.
        sender.ReadOnly = False
    End Sub

    Private Sub seleccion_Enter(sender As Object, e As EventArgs) Handles empleados.Enter, responsable.Enter, asunto.Enter, centro.Enter, empleado_mult.Enter
        ' Con el valor elegido seleccionado, lo que se escriba encima lo sustituye (KeyUp).
        sender.SelectAll()
    End Sub

End Class
