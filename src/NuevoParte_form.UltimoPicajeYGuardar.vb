' Loads and shows the last time entry that the signed-in user created, and saves new or edited
' entries from this form. getUltimoPicaje runs as background work and puts a BindingSource in
' e.Result. ultimo_picaje_worker_RunWorkerCompleted binds that result to grid_ult_picaje and adds
' an Editar button that opens another instance of this form in edit mode. guardar_Click reads the
' hour fields in camposHoras and calls either modificarPicaje or guardarPicaje, depending on
' whether _idsModificar holds ids. Choosing a responsible person or a parte code sets
' responsableSelect and cod_parteSelect and restarts partes_worker.
Imports System.ComponentModel
Imports MySqlConnector
Imports System.Globalization
Imports System.Threading

Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as background work, so it returns its result through e.Result and not to the UI. The
    ''' BindingSource goes there on success, and Nothing on any database or other error after the
    ''' error is logged.
    ''' </summary>
    Private Sub getUltimoPicaje(ByRef e As DoWorkEventArgs)
        Try
            Dim _BBDD As New BBDD
            If _BBDD.isOpen = False Then
                _BBDD.abrirConexion()
            End If

            ' The inner join keeps only the highest id_hist_picaje created by @auth_id, so the
            ' result has at most one row. desglose packs that entry's hour breakdown as
            ' "column#hours" pairs joined by commas.
            Dim sql_string As String = "SELECT
                                s.id_hist_picaje,
	                            s.f_picaje,
	                            s.empleado,
	                            s.asunto,
	                            GROUP_CONCAT(CONCAT(th.campo_vista,'#',d.horas)) AS desglose
                            FROM
                            (SELECT 
	                            h.f_picaje,
	                            h.id_hist_picaje,
	                            UPPER(CONCAT(IFNULL(e.apellidos, e2.apellidos), ', ', IFNULL(e.nombre, e2.nombre))) AS empleado,
	                            CONCAT(a.asunto, IF(s.siglas_prev <> '' OR s.subasunto <> 0 OR s.siglas_post <> '', 
                                    CONCAT('-', s.siglas_prev, IF(s.subasunto <> 0, s.subasunto, ''), s.siglas_post), '')) AS asunto
                            FROM historico_picajes AS h
                            INNER JOIN (
		                            SELECT
			                            MAX(h.id_hist_picaje) AS id_hist_picaje
		                            FROM historico_picajes AS h
		                            WHERE h.id_empleado_creacion = @auth_id
		                            GROUP BY h.id_empleado_creacion
	                            ) AS t ON t.id_hist_picaje = h.id_hist_picaje
                            LEFT JOIN subasuntos AS s ON s.id_subasunto = h.id_subasunto
                            LEFT JOIN asuntos As a ON a.id_asunto = s.id_asunto
                            LEFT JOIN historico_contratos As hc On hc.id_historico_contrato = h.id_historico_contrato
                            LEFT JOIN empleados AS e ON e.cod_empleado = hc.cod_empleado
                            LEFT JOIN empleados AS e2 ON e2.cod_empleado = h.id_empleado) AS s
                            LEFT JOIN desglose_picaje AS d ON d.id_historico_picaje = s.id_hist_picaje
                            LEFT JOIN tipos_horas AS th ON th.id_tipo_hora = d.id_tipo_hora
                            GROUP BY s.id_hist_picaje"

            Dim conString As String = _BBDD.conectionString
            Dim bSource As New BindingSource
            ' The adapter is built from the connection string and not from _BBDD's connection, so
            ' Fill opens and closes its own connection. That is why closing _BBDD just before the
            ' fill does no harm.
            Dim dAdapter As New MySqlDataAdapter(sql_string, conString)
            dAdapter.SelectCommand.Parameters.AddWithValue("@auth_id", _auth_id)
            Dim cBuilder As New MySqlCommandBuilder(dAdapter)
            _BBDD.cerrarConexion()
            Dim dTable As New DataTable
            ' The invariant locale keeps the table's formatting and comparisons independent of the
            ' machine's regional settings.
            dTable.Locale = CultureInfo.InvariantCulture
            dAdapter.Fill(dTable)

            ' Spreads the packed breakdown into one column per hour type, filled only in row 0,
            ' because the query returns at most one row. For example, "A#8,B#1.5" adds column A
            ' with 8 and column B with 1.5.
            If dTable.Rows.Count > 0 Then
                If dTable.Rows(0).Item(4) <> Nothing Then
                    Dim Campos() As String = dTable.Rows(0).Item(4).Split(",")
                    For Each c As String In Campos
                        Dim c2() As String = c.Split("#")
                        dTable.Columns.Add(c2(0))
                        dTable.Rows(0).Item(dTable.Columns.Count - 1) = c2(1)
                    Next
                End If
            End If

            If dTable.Columns.Count > 0 Then
                ' Index 4 is the packed desglose column. After the split it is dropped, so the
                ' data columns are the id, date, employee, subject and then the hour-type columns.
                dTable.Columns.RemoveAt(4)
            End If

            bSource.DataSource = dTable
            e.Result = bSource

        Catch ex As MySqlException
            err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Ultimo Picaje", Nothing, Nothing, ex.Number)
            e.Result = Nothing
        Catch ex As Exception
            err.getError(_auth_id, Nothing, "Exception", ex.Message, "Ultimo Picaje", Nothing, Nothing, Nothing)
            e.Result = Nothing

        End Try

    End Sub

    Private Sub ultimo_picaje_worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles ultimo_picaje_worker.RunWorkerCompleted
        ' The grid is emptied before the result is checked, so a failed load leaves an empty grid
        ' and not the previous entry.
        grid_ult_picaje.DataSource = Nothing
        grid_ult_picaje.Refresh()
        grid_ult_picaje.Columns.Clear()

        If e.Error IsNot Nothing Or e.Result Is Nothing Then Return
        grid_ult_picaje.DataSource = e.Result

        ' The button column is added after binding, so it always comes after every data column.
        Dim acciones As New DataGridViewButtonColumn
        acciones.Name = "acciones"
        acciones.HeaderText = ""
        acciones.Text = "Editar"
        acciones.UseColumnTextForButtonValue = True
        grid_ult_picaje.Columns.Add(acciones)

        ' Column 0 holds id_hist_picaje. It stays hidden but grid_ult_picaje_CellClick reads it to
        ' know which entry to edit.
        grid_ult_picaje.Columns(0).Visible = False
        grid_ult_picaje.Columns(1).HeaderText = "Fecha"
        grid_ult_picaje.Columns(1).Width = 70
        grid_ult_picaje.Columns(1).SortMode = DataGridViewColumnSortMode.Automatic
        grid_ult_picaje.Columns(2).HeaderText = "Empleado"
        grid_ult_picaje.Columns(2).Width = 230
        grid_ult_picaje.Columns(2).SortMode = DataGridViewColumnSortMode.Automatic
        grid_ult_picaje.Columns(3).HeaderText = "Asunto"
        grid_ult_picaje.Columns(3).Width = 70
        grid_ult_picaje.Columns(3).SortMode = DataGridViewColumnSortMode.Automatic

        Dim i As Integer = 0

        ' Columns past index 3 are the dynamic hour-type columns plus the acciones button. The
        ' button is narrower than the hour columns.
        For Each column As DataGridViewColumn In grid_ult_picaje.Columns
            If i > 3 Then
                If grid_ult_picaje.Columns(i).Name = "acciones" Then
                    grid_ult_picaje.Columns(i).Width = 55
                Else
                    grid_ult_picaje.Columns(i).Width = 75
                End If

            End If

            i += 1
        Next

        ' After the loop, i equals the total column count. For example, four fixed columns, three
        ' hour types and the button give 8, which selects the taller height of 55.
        If i > 7 Then
            grid_ult_picaje.Height = 55
        Else
            grid_ult_picaje.Height = 45
        End If

        '###Ajustar el texto del encabezado
        grid_ult_picaje.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grid_ult_picaje.ColumnHeadersDefaultCellStyle.Font = New Font(grid_ult_picaje.Font.FontFamily, 7, FontStyle.Bold)


    End Sub

    Private Sub grid_ult_picaje_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_ult_picaje.CellClick
        ' Header cells report index -1, so clicks on headers are ignored.
        If e.ColumnIndex > -1 And e.RowIndex > -1 Then
            If grid_ult_picaje.Columns(e.ColumnIndex).Name = "acciones" Then
                '### Edita el picaje
                Dim idsModificar As New List(Of String)
                ' Reads the entry id from hidden column 0 of the clicked row.
                idsModificar.Add(grid_ult_picaje.Rows(e.RowIndex).Cells(0).Value)

                If idsModificar.Count > 0 Then
                    ' Opens a new instance of this same form with _idsModificar filled in.
                    ' guardar_Click in that instance then takes the modify branch.
                    Dim nuevaForm As New NuevoParte_form
                    nuevaForm._idsModificar = idsModificar
                    nuevaForm._auth_id = _auth_id
                    nuevaForm._miCnf = _miCnf
                    nuevaForm._id_empresa = _id_empresa
                    '###Para controlar que sólo haya una form de ResumenMensual abierto
                    nuevaForm.formResumen = Nothing
                    nuevaForm.ShowDialog()
                Else
                    MsgBox("No has seleccionado ningún parte")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each lock button toggles whether its date part can be changed and shows a closed or open
    ''' padlock to match.
    ''' </summary>
    Private Sub lock_month_Click(sender As Object, e As EventArgs) Handles lock_month.Click
        If mes.Enabled Then
            mes.Enabled = False
            lock_month.Image = My.Resources.candadoCerrado
        Else
            mes.Enabled = True
            lock_month.Image = My.Resources.candadoAbierto
        End If

    End Sub

    Private Sub lock_year_Click(sender As Object, e As EventArgs) Handles lock_year.Click
        If ano.Enabled Then
            ano.Enabled = False
            lock_year.Image = My.Resources.candadoCerrado
        Else
            ano.Enabled = True
            lock_year.Image = My.Resources.candadoAbierto
        End If

    End Sub

    Private Sub lock_day_Click(sender As Object, e As EventArgs) Handles lock_day.Click
        If dia.Enabled Then
            dia.Enabled = False
            lock_day.Image = My.Resources.candadoCerrado
        Else
            dia.Enabled = True
            lock_day.Image = My.Resources.candadoAbierto
        End If

    End Sub

    Private Sub guardar_Click(sender As Object, e As EventArgs) Handles guardar.Click, guardar_mult.Click
        ' The click handlers stay detached, and both buttons disabled, until the save ends. Extra
        ' clicks during a save cannot start a second one. They are reattached at the end of the
        ' method.
        RemoveHandler guardar.Click, AddressOf guardar_Click
        RemoveHandler guardar_mult.Click, AddressOf guardar_Click

        guardar.Enabled = False
        guardar_mult.Enabled = False

        Dim empleados As New List(Of String)
        Dim fechas As New List(Of String)

        '###Comprobar que hay alguna fecha/empleado en el listado o si hay que añadir sólo uno

        If emple_select.Items.Count > 0 Or listado_fechas.Items.Count > 0 Then
            multiple = True
        Else
            multiple = False
        End If

        If multiple Then
            festivo.Text = ""
            If emple_select.Items.Count = 0 Then
                empleados.Add(Me.empleados.Text)
            Else
                For Each item As Object In emple_select.Items
                    empleados.Add(CType(item, String))
                Next
            End If

            If listado_fechas.Items.Count = 0 Then
                ' Builds the date as year-month-day from the three date fields.
                Dim fecha As String = Me.ano.Text & "-" & Me.mes.Text & "-" & Me.dia.Text
                fechas.Add(fecha)
            Else
                For Each item As String In listado_fechas.Items
                    ' List items are split on "/" and reordered, so day/month/year becomes
                    ' year-month-day.
                    Dim fecha2 As String = item.Split("/")(2) & "-" & item.Split("/")(1) & "-" & item.Split("/")(0)
                    fechas.Add(fecha2)
                Next
            End If

        Else
            Dim fecha As String = Me.ano.Text & "-" & Me.mes.Text & "-" & Me.dia.Text
            fechas.Add(fecha)
            empleados.Add(Me.empleados.Text)
        End If

        ' Turns the checkbox into the 0/1 value passed on to the save routines.
        Dim pendiente_rev As Integer = 0
        If Me.pendiente_rev.Checked Then
            pendiente_rev = 1
        End If

        '### Si es una modificación de registros
        If _idsModificar.Count > 0 Then
            Dim CampoHoras_ht As New Hashtable
            Try
                For Each dictEntry As DictionaryEntry In camposHoras
                    Dim CampoHoras As New Hashtable

                    ' When editing, any non-empty field is kept, including zero, so an hour type
                    ' can be set back to 0. Empty fields are skipped.
                    If dictEntry.Value("campo").Text <> "" Then
                        ' Double.Parse and ToString both use the current culture. The comma is
                        ' then replaced, so the value always carries a dot decimal. In a
                        ' comma-decimal culture, "1,5" becomes "1.5".
                        CampoHoras.Add("valor", Double.Parse(IIf(dictEntry.Value("campo").Text = "", 0, dictEntry.Value("campo").Text)).ToString.Replace(",", "."))
                        CampoHoras.Add("grupo", dictEntry.Value("id_grupo"))
                        CampoHoras_ht.Add(dictEntry.Key, CampoHoras)
                    Else
                        Continue For
                    End If
                Next

                ' Editing uses only the single date and employee shown in the form. The date and
                ' employee lists built above are not passed here.
                modificarPicaje(_idsModificar, CampoHoras_ht, Me.dia.Text, Me.mes.Text, Me.ano.Text, Me.empleados.Text, Me.asunto.Text, Me.subasunto.Text, AsuntoSel, Me.notas.Text, pendiente_rev, empleados_ids, asuntos_ids, _auth_id, False, responsableSelect, cod_parteSelect)

            Catch ex As MySqlException
                ' On a database error, the call's arguments are gathered in the same order as the
                ' modificarPicaje call. They go to err.getError with "modificar", and its returned
                ' text is shown to the user.
                Dim _params As New ArrayList()
                _params.Add(_idsModificar)
                _params.Add(CampoHoras_ht)
                _params.Add(Me.dia.Text)
                _params.Add(Me.mes.Text)
                _params.Add(Me.ano.Text)
                _params.Add(Me.empleados.Text)
                _params.Add(Me.asunto.Text)
                _params.Add(Me.subasunto.Text)
                _params.Add(AsuntoSel)
                _params.Add(Me.notas.Text)
                _params.Add(pendiente_rev)
                _params.Add(empleados_ids)
                _params.Add(asuntos_ids)
                _params.Add(_auth_id)
                _params.Add(responsableSelect)
                _params.Add(cod_parteSelect)

                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Modificar Partes", "modificar", _params, ex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Modificar Partes", Nothing, Nothing, Nothing), MsgBoxStyle.Critical)
            End Try
        Else
            Dim CampoHoras_ht As New Hashtable
            Try
                For Each dictEntry As DictionaryEntry In camposHoras
                    Dim CampoHoras As New Hashtable

                    ' Inserting skips fields that are empty or parse to zero, so only hour types
                    ' with a non-zero value are saved.
                    If IIf(dictEntry.Value("campo").Text = "", 0, dictEntry.Value("campo").Text) <> 0 And Double.Parse(IIf(dictEntry.Value("campo").Text = "", 0, dictEntry.Value("campo").Text)) <> 0.0 Then
                        CampoHoras.Add("valor", Double.Parse(IIf(dictEntry.Value("campo").Text = "", 0, dictEntry.Value("campo").Text)).ToString.Replace(",", "."))
                        CampoHoras.Add("grupo", dictEntry.Value("id_grupo"))
                        CampoHoras_ht.Add(dictEntry.Key, CampoHoras)
                    Else
                        Continue For
                    End If
                Next

                ' One call receives every selected employee and date, together with the same hour
                ' breakdown.
                guardarPicaje(empleados, fechas, CampoHoras_ht, AsuntoSel, pendiente_rev, empleados_ids, asuntos_ids, _auth_id, False, responsableSelect, cod_parteSelect)

            Catch ex As MySqlException
                ' Gathers the guardarPicaje arguments in call order and hands them to err.getError
                ' with "insertar".
                Dim _params As New ArrayList()
                _params.Add(empleados)
                _params.Add(fechas)
                _params.Add(CampoHoras_ht)
                _params.Add(AsuntoSel)
                _params.Add(pendiente_rev)
                _params.Add(empleados_ids)
                _params.Add(asuntos_ids)
                _params.Add(_auth_id)
                _params.Add(responsableSelect)
                _params.Add(cod_parteSelect)

                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", ex.Message, "Insertar Partes", "insertar", _params, ex.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Insertar Partes", Nothing, Nothing, Nothing), MsgBoxStyle.Critical)
            End Try
        End If

        ' Both exception branches are caught, so this point is reached after success or failure,
        ' and the buttons always come back.
        guardar_mult.Enabled = True
        guardar.Enabled = True

        AddHandler guardar.Click, AddressOf guardar_Click
        AddHandler guardar_mult.Click, AddressOf guardar_Click

    End Sub

    Private Sub responsable_TextChanged(sender As Object, e As EventArgs) Handles responsable.TextChanged
        ' Filtering starts once more than one character has been typed.
        If sender.Text.ToString.Count > 1 Then
            ' Every space-separated word must appear in a name for it to stay. Typing "ana gar"
            ' keeps only names that contain both "ana" and "gar", in any case.
            Dim str_tocomp() As String = responsable.Text.ToLower.Split(" ") ' Tomar en cuenta espacio en blanco
            lista_responsables.Items.Clear()

            ' Filtrar lista, eliminando valores que no tengan coincidencias

            Dim datsource() As String = todosEmpleados.ToArray

            For Each ct As String In str_tocomp
                If ct <> "" Then
                    datsource = (From x As String In datsource Where x.ToLower.Contains(ct) Select x).Distinct.ToArray
                End If
            Next

            ' A single match is picked automatically through elegirResponsable, which also locks
            ' the text box.
            If datsource.Count = 1 Then 'Si queda sólo una coincidencia, selecciona ese valor y oculta la lista
                lista_responsables.Items.AddRange(datsource)
                lista_responsables.SetSelected(0, True)
                elegirResponsable()
                lista_responsables.Hide()
            ElseIf datsource.Count = 0 Then ' Si no hay coincidencia, se elimina esta letra
                ' With no match, the last typed character is removed. That change fires this
                ' handler again and filters on the shorter text.
                responsable.Text = responsable.Text.Remove(responsable.Text.Length - 1)
                responsable.Select(responsable.Text.Length, 0)
            Else ' Si hay más de una coincidencia, actualiza la lista y la muestra desplegada
                lista_responsables.Items.AddRange(datsource)
                lista_responsables.Show()
                lista_responsables.BringToFront()
            End If
            ' Actualiza la altura de la lista, para que muestre entera, siempre se ha de hacer después de los Items.Add
            lista_responsables.Height = lista_responsables.ItemHeight * (lista_responsables.Items.Count + 1)
        ElseIf sender.Text.ToString.Count = 0 Then
        End If
    End Sub

    ''' <summary>
    ''' Applies the highlighted list entry as the responsible person and then reloads that person's
    ''' partes.
    ''' </summary>
    Private Sub elegirResponsable()
        If lista_responsables.SelectedIndex >= 0 Then
            Dim startstringplace As Integer = lista_responsables.SelectedItem.ToString.IndexOf(" ") + 1
            Dim lenght_substring As Integer = lista_responsables.SelectedItem.ToString.Length - startstringplace
            Dim selectresponsable As String = lista_responsables.SelectedItem.ToString.Substring(startstringplace, lenght_substring)
            Dim newresponsable As String = lista_responsables.SelectedItem.ToString
            ' The handler is detached while the full name is written. Otherwise the new text would
            ' run the filter again.
            RemoveHandler responsable.TextChanged, AddressOf responsable_TextChanged
            responsable.Text = newresponsable
            responsable.ReadOnly = True
            responsable.BackColor = Color.White
            AddHandler responsable.TextChanged, AddressOf responsable_TextChanged
            lista_responsables.Items.Clear()
            lista_responsables.Hide()
            ' Añadir el codigo de responsable

            responsableSelect = empleados_ids.Item(newresponsable)("cod_empleado")
            cod_parteSelect = -1

            ' RunWorkerAsync throws while the worker is busy. A running load is therefore
            ' cancelled and the UI is pumped until it finishes, and then the worker is started
            ' again.
            If partes_worker.IsBusy Then
                partes_worker.CancelAsync()

                While partes_worker.IsBusy
                    System.Windows.Forms.Application.DoEvents()
                End While

                partes_worker.RunWorkerAsync()
            Else
                partes_worker.RunWorkerAsync()
            End If
        End If
    End Sub

    Private Sub lista_responsables_Click(sender As Object, e As EventArgs) Handles lista_responsables.Click
        elegirResponsable()
    End Sub

    Private Sub cod_parte_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cod_parte.SelectedIndexChanged
        '### Actualiza los picajes del usuario

        If cod_parte.SelectedIndex = 0 Then
            cod_parteSelect = 0
        Else
            cod_parteSelect = CType(cod_parte.SelectedValue, Integer)
        End If

        ' Restarts the load in the same way as elegirResponsable, cancelling a running worker and
        ' waiting for it to stop first.
        If partes_worker.IsBusy Then
            partes_worker.CancelAsync()

            While partes_worker.IsBusy
                System.Windows.Forms.Application.DoEvents()
            End While

            partes_worker.RunWorkerAsync()
        Else
            partes_worker.RunWorkerAsync()
        End If

    End Sub
End Class
